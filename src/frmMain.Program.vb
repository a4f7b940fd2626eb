Imports System.IO
Imports System.Threading
Imports YelloCore.modGlobal

''' <summary>
''' The parts of the main window that the other frmMain files call and nothing held: start-up,
''' the page-fetch helper's answers, the display helpers and the runner's coordinator.
''' </summary>
Partial Public Class frmMain

    Private m_frmBrowser As BrowserForm
    Private m_tmrHelperAnswers As System.Threading.Timer
    Private m_iTotalRecords As Integer
    Private m_oExtractionCompleted As New YelloCore.clsExtraction
    Private aryProjectId() As String
    Private g_bMainFormRefresh As Boolean
    Private threadProxyListDownloader, threadProxyListExpireTimer, m_tNoIE, threadProxyBrowser, threadSingleProxyTest As Thread
    Private dtProjectId, dtTotalItemCount, dtExport, dtProject, dtProjectItems, dgvDBDestination As New DataTable
    Private m_frmProxyBrowser As Form
    Private m_eKeywordsScrapeState As EKeywordsScrapeState

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ReadOptionsFile()
        m_oYellowPagesScrape = New clsYellowPagesScrape
        m_oYPScrapeCache = New clsYPScrapeCache
        modYPFree.m_YPFree_Search = m_oYellowPagesScrape
        m_oLockGetNextURL = New Object
        If Not File.Exists(Application.StartupPath & PATH_TEMP_DATABASE) Then SaveEmbeddedFile(RES_TEMP_DATABASE, Application.StartupPath & PATH_TEMP_DATABASE)
        m_moDatabase = New clsYTFreeDB(Application.StartupPath & PATH_TEMP_DATABASE)
        m_clsYTFreeDB = m_moDatabase
        m_clsYFreeRunner = New clsYTFreeRunner(m_clsYTFreeDB)
        LoadProxyList()
        m_iMainWindowHandle = Me.Handle.ToInt32
        Me.Text = modApp.m_oAppProfile.GetAppTitle()
        SetUpWorkerSlots(False)
        m_eventCacheRequestContinue = New AutoResetEvent(False)
        m_eventCacheRequestAddNew = New AutoResetEvent(False)
        Directory.CreateDirectory(Application.StartupPath & SUBDIRECTORY_CACHE)
        m_tmrHelperAnswers = New System.Threading.Timer(AddressOf ReceiveHelperAnswers, Nothing, 250, 250)
        DisplayLicenseStatus()
        UpdateReadyStatus()
    End Sub

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Application.DoEvents()
        If m_oLicense.m_eLicenseMode = ELicenseMode.ELM_TRIAL Then ChooseEdition()
        SetUpWorkerSlots()
        DisplayLicenseStatus()
        DisplayProjectStatGUIHandler()
        ExtractYellowPagesData()
        If m_eAppState <> EAppState.EAS_EXPIRED Then InitAndStartYPFreeRunner()
    End Sub

    ''' <summary>
    ''' Holds the worker count to the chosen edition's table by the settings dialog's rule (Lite
    ''' 2/3/4/5, Pro 3/5/8/10, Unlimited 3/6/10/15; a count outside it becomes its first one),
    ''' whatever the settings file says, and gives each worker its page-fetch slot. Load leaves the
    ''' count as it is (bHoldToEdition False), as the edition is not chosen before Shown.
    ''' </summary>
    Private Sub SetUpWorkerSlots(Optional ByVal bHoldToEdition As Boolean = True)
        Dim aCounts() As Integer = Nothing
        Select Case m_oLicense.m_eAppEdition
            Case EAppEdition.Lite
                aCounts = New Integer() {2, 3, 4, 5}
            Case EAppEdition.Pro
                aCounts = New Integer() {3, 5, 8, 10}
            Case EAppEdition.Unlimited
                aCounts = New Integer() {3, 6, 10, 15}
        End Select
        If bHoldToEdition AndAlso aCounts IsNot Nothing AndAlso Array.IndexOf(aCounts, m_iMaxConcurrentWorker) < 0 Then m_iMaxConcurrentWorker = aCounts(0)
        m_eventCacheRequest = New AutoResetEvent(m_iMaxConcurrentWorker - 1) {}
        For i As Integer = 0 To m_iMaxConcurrentWorker - 1
            m_eventCacheRequest(i) = New AutoResetEvent(False)
        Next
        m_rHtmlPage = New String(m_iMaxConcurrentWorker - 1) {}
        m_eHTTPINET_STATUS = New HTTPINET_STATUS(m_iMaxConcurrentWorker - 1) {}
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        m_bAppExitCalled = True
        m_moDatabase.Close()
    End Sub

    Private Sub frmMain_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        m_bAppExitCalled = True
        If m_tmrHelperAnswers IsNot Nothing Then m_tmrHelperAnswers.Dispose()
    End Sub

    Private Sub cmdOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOptions.Click
        mnuOptionsSettings_Click(sender, e)
    End Sub

    Private Sub cmdLicense_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLicense.Click
        mnuUpgradePurchase_Click(sender, e)
    End Sub

    ''' <summary>Opens the archive browser; a page it adds becomes a new row of the status grid.</summary>
    Private Sub cmdKeywordsAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdKeywordsAdd.Click
        If m_frmBrowser Is Nothing Then m_frmBrowser = New BrowserForm
        m_frmBrowser.ShowDialog(Me)
        ' Under Mono a modal form that ends with Hide leaves its owner disabled.
        Me.Enabled = True
        If m_frmBrowser.MatchCount >= 0 Then
            dgExtractionStatus.Rows.Add(dgExtractionStatus.Rows.Count + 1, StripProxy(m_frmBrowser.LastUrl), LanlezaCore.UrlHelper.GetArchiveSiteName(m_frmBrowser.LastUrl), m_frmBrowser.StartPage, m_frmBrowser.CountText, _
                Now.ToString(FORMAT_DATE_TIME_US_FULL), m_frmBrowser.MatchCount, 0, 0, m_iTotalRecords, FORMAT_NOT_AVAILABLE, FORMAT_NOT_COMPLETED, FORMAT_NOT_AVAILABLE)
        End If
    End Sub

    Private Sub picCompare_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picCompare.Click
        Using oHelp As New frmHelpAdd
            oHelp.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Continues the paused program from a restored row: the state leaves the paused value, so
    ''' the runner's workers and any waiting page request go on.
    ''' </summary>
    Private Sub AddHandler_DoubleClick(ByVal szUrlNext As String)
        RemoveHandler dgExtractionStatus.CellDoubleClick, AddressOf dgExtractionStatus_CellDoubleClick
        AddHandler dgExtractionStatus.CellDoubleClick, AddressOf dgExtractionStatus_CellDoubleClick
    End Sub

    Private Sub dgExtractionStatus_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If m_eAppState <> EAppState.EAS_NOT_RUNNING Then Exit Sub
        m_eAppState = EAppState.ProjectRunning
        btnStart.Text = TEXT_START
        EnableControls(True, True, True, True, False, True, True, True, True)
    End Sub

    ''' <summary>Enables the main window's controls: start, settings, licence, add keywords, compare, the project grid, then the menus.</summary>
    Private Sub EnableControls(ByVal bStart As Boolean, ByVal bSettings As Boolean, ByVal bLicense As Boolean, ByVal bKeywordsAdd As Boolean, ByVal bCompare As Boolean, _
                               ByVal bProjects As Boolean, ByVal bTool As Boolean, ByVal bHelp As Boolean, ByVal bProjectMenu As Boolean)
        btnStart.Enabled = bStart
        btnSettings.Enabled = bSettings
        cmdLicense.Enabled = bLicense
        cmdKeywordsAdd.Enabled = bKeywordsAdd
        picCompare.Enabled = bCompare Or bKeywordsAdd
        dgvProjects.Enabled = bProjects
        mnuTool.Enabled = bTool
        mnuHelp.Enabled = bHelp
        mnuProject.Enabled = bProjectMenu
    End Sub

#Region "Page-fetch helper answers"

    ''' <summary>
    ''' The helper writes its answer into the cache folder as ANSWER_PREFIX handle_slot.htm: the
    ''' status on the first line, the page after it. Each answer fills its slot and wakes the
    ''' request that waits on it.
    ''' </summary>
    Private Sub ReceiveHelperAnswers(ByVal oState As Object)
        Dim szFolder As String = Application.StartupPath & SUBDIRECTORY_CACHE
        If Not Directory.Exists(szFolder) Then Exit Sub
        For Each szFile As String In Directory.GetFiles(szFolder, ANSWER_PREFIX & CStr(m_iMainWindowHandle) & "_*.htm")
            Try
                Dim szText As String = File.ReadAllText(szFile)
                File.Delete(szFile)
                Dim iSlot As Integer = CInt(Path.GetFileNameWithoutExtension(szFile).Split("_"c)(2))
                Dim iBreak As Integer = szText.IndexOf(vbLf)
                Dim eStatus As HTTPINET_STATUS = CInt(szText.Substring(0, iBreak).Trim)
                Dim szPage As String = szText.Substring(iBreak + 1)
                Select Case iSlot
                    Case -1
                        m_rHtmlPageContinue = szPage
                        m_eHTTPINET_STATUSContinue = eStatus
                        m_eventCacheRequestContinue.Set()
                    Case -99
                        m_rHtmlPageAddNew = szPage
                        m_eHTTPINET_STATUSAddNew = eStatus
                        m_eventCacheRequestAddNew.Set()
                    Case Else
                        m_rHtmlPage(iSlot) = szPage
                        m_eHTTPINET_STATUS(iSlot) = eStatus
                        m_eventCacheRequest(iSlot).Set()
                End Select
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>The worker's window is its process here, so its window text is its first argument: the main window handle.</summary>
    Private Function InstanceToWnd(ByVal iProcessId As Integer) As Integer
        Return iProcessId
    End Function

    Private Function GetWorkerWindowText(ByVal iWnd As Integer) As String
        Dim aArgs() As String = File.ReadAllText("/proc/" & iWnd & "/cmdline").Split(ChrW(0))
        For i As Integer = 0 To aArgs.Length - 2
            If aArgs(i).EndsWith(WORKER_PROCESS_NAME & ".exe") Then Return aArgs(i + 1)
        Next
        Return String.Empty
    End Function

#End Region

#Region "Runner"

    ''' <summary>Hands the keyword items to the database queue and starts one website worker per worker index.</summary>
    Private Sub _ThreadProcYPFreeRunner(ByVal oKeywordItems As Object)
        m_clsYTFreeDB.AddKeywordItems(CType(oKeywordItems, ArrayList))
        DoSetKeywordsScrapeState(EKeywordsScrapeState.enumKeywordsScrapeStateRunning)
        aryThreadYP = New Thread(m_iMaxConcurrentWorker - 1) {}
        For i As Integer = 0 To m_iMaxConcurrentWorker - 1
            aryThreadYP(i) = New Thread(AddressOf _ThreadProcYPFreeWebsiteRunner)
            aryThreadYP(i).IsBackground = True
            aryThreadYP(i).Start(i)
        Next
    End Sub

    Private Function GetActiveProxyCount() As Integer
        Dim iCount As Integer = 0
        SyncLock m_oSyncLockProxyInUseAddress
            For Each oItem As clsProxyListItem In m_dicProxyList.Values
                If oItem.m_eProxyState <> EProxyStatus.enumProxyStateOffline Then iCount += 1
            Next
        End SyncLock
        Return iCount
    End Function

    Private Sub DoStatusText(ByVal szText As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String)(AddressOf DoStatusText), szText)
        Else
            slbMain.Text = szText
        End If
    End Sub

    Private Sub ShowProgress(ByVal szText As String)
        slbYPFreeRunner.Text = szText
    End Sub

    ''' <summary>Adds a line to the info view.</summary>
    Private Sub DoDisplayMain(ByVal iWorker As Integer, ByVal szText As String, ByVal oColor As Color, ByVal bClear As Boolean, ByVal bNewLine As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Integer, String, Color, Boolean, Boolean)(AddressOf DoDisplayMain), iWorker, szText, oColor, bClear, bNewLine)
            Exit Sub
        End If
        If bClear Then txtDisplay.Clear()
        txtDisplay.ForeColor = oColor
        txtDisplay.AppendText(szText & IIf(bNewLine, vbCrLf, ""))
    End Sub

    ''' <summary>Adds the record as a row of the output grid, before the worker goes on to clear the item.</summary>
    Private Sub DoDisplayOutputRecord(ByVal oItem As clsKeywordItem, ByVal szId As String, ByVal szDate As String, ByVal szKeyword As String, ByVal szLocation As String)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of clsKeywordItem, String, String, String, String)(AddressOf DoDisplayOutputRecord), oItem, szId, szDate, szKeyword, szLocation)
            Exit Sub
        End If
        Dim iRow As Integer = dgvDisplay.Rows.Add()
        With dgvDisplay.Rows(iRow)
            .Cells(colBusinessName.Index).Value = oItem.BusinessName
            .Cells(colFullAddress.Index).Value = oItem.Address
            .Cells(colLocality.Index).Value = oItem.Suburb
            .Cells(colProvince.Index).Value = oItem.State
            .Cells(colPostalCode.Index).Value = oItem.PostCode
            .Cells(colTelephone.Index).Value = String.Join(m_szExportMultiItemsDelimitedChar, New String() {oItem.WebsitePhone, oItem.Phone2, oItem.Phone3})
            .Cells(colFax.Index).Value = oItem.FaxNumber
            .Cells(colEmail.Index).Value = String.Join(m_szExportMultiItemsDelimitedChar, New String() {oItem.Email, oItem.Email2, oItem.Email3})
            .Cells(colWebsite.Index).Value = oItem.WebsiteURL
            .Cells(colDesc.Index).Value = oItem.Description
            .Cells(colCategories.Index).Value = oItem.Category
            .Cells(colWebMobileFriendly.Index).Value = oItem.IsMobileFriendly
            .Cells(colUrlMobile.Index).Value = oItem.MobileURL
            .Cells(colUrlFacebook.Index).Value = oItem.FacebookURL
            .Cells(colUrlTwitter.Index).Value = oItem.TwitterURL
        End With
    End Sub

    Private Sub DoSetKeywordsScrapeState(ByVal eState As EKeywordsScrapeState)
        m_eKeywordsScrapeState = eState
    End Sub

#End Region

#Region "Proxies"

    Private Sub LoadProxyList()
        m_dicProxyList.Clear()
        If m_eProxyOption <> EProxyOption.List OrElse Not File.Exists(m_szProxyListPath) Then Exit Sub
        For Each szLine As String In File.ReadAllLines(m_szProxyListPath)
            szLine = szLine.Trim
            If szLine <> String.Empty AndAlso Not m_dicProxyList.ContainsKey(szLine) Then
                m_dicProxyList.Add(szLine, New clsProxyListItem(szLine))
                If m_szPrimaryProxyAddress = String.Empty Then m_szPrimaryProxyAddress = szLine
            End If
        Next
        txtProxyTotal.Text = CStr(m_dicProxyList.Count)
    End Sub

    ''' <summary>
    ''' Counts the request's result on its proxy and adds a row to the proxy grid with the counts as
    ''' they are after this request. Any answer of the site counts for the proxy; no answer or the
    ''' helper's time-out counts against it and takes it offline.
    ''' </summary>
    Private Sub AddNewProxyStatsRow(ByVal iWorker As Integer, ByVal szProxy As String, ByVal dtUsed As Date, ByVal eStatus As HTTPINET_STATUS)
        Dim oItem As clsProxyListItem = Nothing
        Dim aRow() As Object
        SyncLock m_oSyncLockProxyInUseAddress
            If Not m_dicProxyList.TryGetValue(szProxy, oItem) Then Exit Sub
            If eStatus <> HTTPINET_STATUS.HTTP_STATUS_NONE AndAlso eStatus <> HTTPINET_STATUS.REQUEST_TIMEOUT Then
                oItem.m_iSuccessCount += 1
                oItem.m_eProxyState = EProxyStatus.enumProxyStateOnline
            Else
                oItem.m_iFailCount += 1
                oItem.m_eProxyState = EProxyStatus.enumProxyStateOffline
            End If
            aRow = New Object() {szProxy, iWorker, dtUsed.ToString(FORMAT_DATE_TIME_US_FULL), oItem.m_iSuccessCount, oItem.m_iFailCount, oItem.SuccessRate.ToString("0.00"), oItem.m_eProxyState.ToString}
        End SyncLock
        Me.BeginInvoke(New Action(Sub() dgvProxyList.Rows.Add(aRow)))
        DisplayProxyCounts()
    End Sub

    Private Sub DisplayProxyCounts()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(AddressOf DisplayProxyCounts))
            Exit Sub
        End If
        txtProxyOnline.Text = CStr(GetActiveProxyCount())
        txtProxyOffline.Text = CStr(m_dicProxyList.Count - GetActiveProxyCount())
    End Sub

    Private Function FindBestProxySuccessRate(ByVal alProxies As ArrayList) As Double
        Dim dblBest As Double = 0
        For Each oItem As clsProxyListItem In alProxies
            If oItem.SuccessRate > dblBest Then dblBest = oItem.SuccessRate
        Next
        Return dblBest
    End Function

    ''' <summary>Every 30 seconds puts the offline proxies back in the rotation, until one is usable again.</summary>
    Private Sub _ThreadProcMonitorProxy()
        Do
            Thread.Sleep(30000)
            SyncLock m_oSyncLockProxyInUseAddress
                For Each oItem As clsProxyListItem In m_dicProxyList.Values
                    oItem.m_eProxyState = EProxyStatus.enumProxyStateOnline
                Next
            End SyncLock
        Loop Until GetActiveProxyCount() > 0
        DisplayProxyCounts()
        m_thrdMonitorProxy = Nothing
    End Sub

    Private Sub _ThreadProc_YPFreeWarnLowProxyCount()
        If m_bProxyListLowProxyCountWarning Then
            MsgBox("Only " & GetActiveProxyCount() & " proxies are left in the proxy list.", MsgBoxStyle.Exclamation, m_szAppProductName)
        End If
    End Sub

#End Region

#Region "Status"

    Private Sub DisplayLicenseStatus()
        slbExtractMode.Text = m_oLicense.m_eLicenseMode.ToString & " / " & m_oLicense.m_eAppEdition.ToString
    End Sub

    Private Sub DisplayTimerStatus()
        slbProxy.Text = "Proxy: " & m_eProxyOption.ToString
    End Sub

    Private Sub DisplayProjectStatGUIHandler()
        slbYPFreeRunner.Text = m_iMaxConcurrentWorker & " workers"
    End Sub

    Private Sub UpdateReadyStatus()
        DisplayTimerStatus()
        DisplayProjectStatGUIHandler()
        DoStatusText(m_eAppState.ToString)
    End Sub

    Private Sub UpdateExportMultiItemsDelimitedChar()
        m_szExportMultiItemsDelimitedChar = New String() {";", ",", "|"}(Math.Max(0, Math.Min(2, m_eExportMultiItemsDelimitedChar)))
    End Sub

    Private Sub PeriodicReadyCheck()
        If m_oLicense.m_eLicenseMode = ELicenseMode.ELM_TRIAL Then Me.Text = modApp.m_oAppProfile.GetAppTitle()
        UpdateReadyStatus()
    End Sub

    Private Sub ClearCacheFolder()
        DeleteAllYPCacheFiles()
    End Sub

#End Region

End Class
