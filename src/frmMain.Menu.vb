' Menu handlers for the main form: starting a new project, opening the license and options
' dialogs, and opening a PC information folder. Starting a new project stops the background
' threads and matching worker processes, resets the temporary project, database and proxy files,
' and clears the grids and tables. The options handler works in two passes on one reused dialog
' instance: it copies the current global settings into the dialog's controls, shows it modally,
' and only if the dialog reports OK copies the values back, writes the options file and refreshes
' status. The license handler also reuses one dialog instance and sets which buttons are visible
' from the license mode and whether a project is running.
Imports System.IO
Imports System.Threading
Imports YelloCore.modGlobal
Imports System.Net, System.Net.Mail
Imports System.Configuration
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports YelloCore

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' With rows in the project grid, the whole reset runs only after the user confirms; with an
    ''' empty grid, only the temporary files and database are reset and no threads or processes are
    ''' touched.
    ''' </summary>
    Private Sub mnuProjectNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.dgvProjects.RowCount > 0 Then
            Dim bMsg As MsgBoxResult = MsgBox(MSG_CONFIRM_NEW_PROJECT, MsgBoxStyle.YesNo, m_szAppProductName)
            If bMsg = MsgBoxResult.Yes Then

                'stop all workers
                If aryThreadYP Is Nothing = False Then
                    ' Walks the worker thread slots by the current worker count, aborting each
                    ' slot that holds a thread; empty slots are skipped.
                    For i As Integer = 0 To m_iMaxConcurrentWorker - 1
                        If aryThreadYP(i) Is Nothing = False Then aryThreadYP(i).Abort()
                    Next
                End If
                If threadProxyListDownloader Is Nothing = False Then
                    threadProxyListDownloader.Abort()
                End If
                If threadProxyListExpireTimer Is Nothing = False Then
                    threadProxyListExpireTimer.Abort()
                End If
                ' This reference and the proxy browser thread are set to Nothing after aborting,
                ' while the other aborted threads keep their references.
                If m_tNoIE Is Nothing = False Then
                    m_tNoIE.Abort()
                    m_tNoIE = Nothing
                End If
                If threadProxyBrowser Is Nothing = False Then
                    threadProxyBrowser.Abort()
                    threadProxyBrowser = Nothing
                End If
                If threadSingleProxyTest Is Nothing = False Then
                    threadSingleProxyTest.Abort()
                End If

                ' Finds every running process with the worker executable name so leftover workers
                ' can be terminated along with the threads.
                Dim aryWorkerProcess() As System.Diagnostics.Process
                aryWorkerProcess = System.Diagnostics.Process.GetProcessesByName(WORKER_PROCESS_NAME)
                Dim strWindowText As String = String.Empty
                For Each proc As System.Diagnostics.Process In aryWorkerProcess
                    Try
                        ' Each worker's window text is compared with this form's handle as a
                        ' string, so only workers tied to this main window are terminated and
                        ' workers of another running copy are left alone; an error on one process
                        ' is ignored so the loop goes on to the next.
                        strWindowText = GetWorkerWindowText(InstanceToWnd(proc.Id))
                        If strWindowText = m_iMainWindowHandle.ToString Then
                            TerminateProcess(proc.Handle, 0)
                        End If
                    Catch ex As System.Exception

                    End Try
                Next
                Call m_moProxy.Reset()
                If File.Exists(Application.StartupPath & PATH_TEMP_PROJECT_FILE) Then
                    Try
                        File.Delete(Application.StartupPath & PATH_TEMP_PROJECT_FILE)
                    Catch ex As System.Exception

                    End Try
                End If
                ' The database is closed before its file is deleted so the file is released; if
                ' the file existed it is replaced by a fresh copy of the embedded resource and
                ' then compacted.
                m_moDatabase.Close()
                If File.Exists(Application.StartupPath & PATH_TEMP_DATABASE) Then
                    Try
                        File.Delete(Application.StartupPath & PATH_TEMP_DATABASE)
                    Catch ex As Exception

                    End Try
                    'repair the database if required
                    SaveEmbeddedFile(RES_TEMP_DATABASE, Application.StartupPath & PATH_TEMP_DATABASE)
                    m_moDatabase.CompactDatabase(Application.StartupPath & PATH_TEMP_DATABASE)
                End If
                ' This branch removes the proxy list file, whereas the empty-grid branch further
                ' down removes the temporary proxy list file instead.
                If File.Exists(Application.StartupPath & PATH_PROXY_LIST_FILE) Then
                    Try
                        File.Delete(Application.StartupPath & PATH_PROXY_LIST_FILE)
                    Catch ex As Exception

                    End Try
                End If
                'Worker Thread Initialization
                m_eventCacheRequest = New Threading.AutoResetEvent(0) {}
                ' Each of these shared arrays is replaced with a one-element array (upper bound
                ' 0), dropping all entries from the previous project.
                aryProjectId = New String(0) {}
                m_eHTTPINET_STATUS = New HTTPINET_STATUS(0) {}
                g_bMainFormRefresh = True
                m_eAppState = EAppState.UserIdle

                ' Clears both grids and every backing table so no rows from the old project
                ' survive into the new one.
                modApp.m_oProxyBrowser.Reset()
                dgvProjects.Rows.Clear()
                dtProjectId.Clear()
                dtTotalItemCount.Clear()
                dgvExportFields.Rows.Clear()
                dtExport.Rows.Clear()
                dtProject.Clear()
                dtProjectItems.Clear()
                dgvDBDestination.Clear()

                DisplayTimerStatus()
                DoStatusText(String.Empty)
                ShowProgress(String.Empty)
                ' Returns the start/stop button, the low proxy count warning flag and the record
                ' counter to their idle values so the next run starts clean.
                btnProjectStartStop.Text = TEXT_START
                m_bLowProxyCountWarningShown = False
                m_iTotalRecords = 0
                EnableControls(True, True, True, True, False, True, True, True, True)
                'check the internet date for Periodic License Mode
                If m_oLicense.m_eLicenseMode = ELicenseMode.Periodic Then
                    ' Under a periodic license the internet time is fetched again, and the license
                    ' status display is refreshed only when that call reports that Winsock could
                    ' not be started.
                    If GetInternetDateTime(m_oLicense.m_dtInternet, 0) = ErrorCode.WinsockInitiateFailed Then
                        DisplayLicenseStatus()
                    End If
                End If
                ClearCacheFolder()
                ' Both branches end by calling the ready check, so status is re-evaluated whether
                ' or not a full reset took place.
                PeriodicReadyCheck()
            End If
        Else
            ' Empty-grid path: only the temporary project file, temporary proxy list and temporary
            ' database are reset; threads, processes and grid data are left as they are.
            If File.Exists(Application.StartupPath & PATH_TEMP_PROJECT_FILE) Then
                Try
                    File.Delete(Application.StartupPath & PATH_TEMP_PROJECT_FILE)
                Catch ex As System.Exception

                End Try
            End If
            If File.Exists(Application.StartupPath & PATH_PROXY_LIST_TEMP) Then
                Try
                    File.Delete(Application.StartupPath & PATH_PROXY_LIST_TEMP)
                Catch ex As System.Exception

                End Try
            End If
            m_moDatabase.Close()
            If File.Exists(Application.StartupPath & PATH_TEMP_DATABASE) Then
                Try
                    File.Delete(Application.StartupPath & PATH_TEMP_DATABASE)
                Catch ex As Exception

                End Try
                'repair the database if required
                SaveEmbeddedFile(RES_TEMP_DATABASE, Application.StartupPath & PATH_TEMP_DATABASE)
                m_moDatabase.CompactDatabase(Application.StartupPath & PATH_TEMP_DATABASE)
            End If
            PeriodicReadyCheck()
        End If
    End Sub

    Private Sub mnuProjectList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only clears the grid selection; no data is changed.
        dgvProjects.ClearSelection()
    End Sub

    Private Sub mnuUpgradePurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The license dialog is created on first use and reused afterwards, so control states set
        ' here carry over between openings.
        If m_frmLicenseInstance Is Nothing Then m_frmLicenseInstance = New YelloCore.frmLicense
        m_frmLicenseInstance.SetPcId(m_oLicense.GeneratePcIdEnc)
        m_frmLicenseInstance.SetMAC(m_oLicense.m_szMAC)
        m_szPurchaseWeblink = modApp.m_oAppProfile.GetPurchaseWeblink()
        ' Trial: the key box is cleared, and installing a key is allowed only while no project is
        ' running. Periodic: the dialog syncs to the periodic license, install stays hidden, and
        ' delete is shown only when idle. Any other mode falls through and the dialog keeps its
        ' earlier control states.
        Select Case m_oLicense.m_eLicenseMode
            Case ELicenseMode.Trial
                m_frmLicenseInstance.txtLicenseDesc.Text = TEXT_LICENSE_TRIAL
                m_frmLicenseInstance.txtLicenseKey.Clear()
                If m_eAppState = EAppState.ProjectRunning Then
                    'only allow to acquire key in normal mode
                    m_frmLicenseInstance.cmdInstallKey.Visible = False
                    m_frmLicenseInstance.cmdLicDelete.Visible = False
                    m_frmLicenseInstance.txtLicenseKey.ReadOnly = True
                Else
                    m_frmLicenseInstance.cmdInstallKey.Visible = True
                    m_frmLicenseInstance.cmdLicDelete.Visible = False
                    m_frmLicenseInstance.txtLicenseKey.ReadOnly = False
                End If
            Case ELicenseMode.Periodic
                m_frmLicenseInstance.SyncToPeriodicLicense()
                If m_eAppState = EAppState.ProjectRunning Then
                    'only allow to acquire key in normal mode
                    m_frmLicenseInstance.cmdInstallKey.Visible = False
                    m_frmLicenseInstance.cmdLicDelete.Visible = False
                Else
                    m_frmLicenseInstance.cmdInstallKey.Visible = False
                    m_frmLicenseInstance.cmdLicDelete.Visible = True
                End If
        End Select
        m_frmLicenseInstance.ShowDialog()
        ' The title is rebuilt after the modal dialog closes because the license may have changed
        ' while it was open.
        Me.Text = modApp.m_oAppProfile.GetAppTitle()
    End Sub

    Private Sub mnuOptionsSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Snapshot of the proxy option taken before the dialog opens; after saving it is compared
        ' with the current value to decide whether the proxy browser window must be thrown away.
        Dim eProxyMode As EProxyOption = m_eProxyOption
        'display the settings configuration form
        If m_frmOptionsInstance Is Nothing Then m_frmOptionsInstance = New YelloCore.frmOptions
        'set the properties for options window
        m_frmOptionsInstance.lblExtractModeFast.Text = TEXT_EXTRACT_MODE_FAST
        m_frmOptionsInstance.lblExtractModeDetail.Text = TEXT_EXTRACT_MODE_DETAIL
        'the detailed mode code is commented out, the extract mode is set to Fast (Index Page Only)
        m_frmOptionsInstance.lblExtractModeDetail.Visible = False
        m_frmOptionsInstance.optExtractModeFast.Checked = True
        m_frmOptionsInstance.optExtractModeDetail.Checked = False
        m_frmOptionsInstance.optExtractModeDetail.Visible = False
        m_frmOptionsInstance.chkWebsiteGenericExtract.Checked = m_bOptionWebsiteGenericExtract
        m_frmOptionsInstance.chkIndexPageTextLog.Checked = m_bOptionYPIndexPageTextLog
        m_frmOptionsInstance.chkIndexPageImageLog.Checked = m_bOptionYPIndexPageImageLog

        m_frmOptionsInstance.txtExportFolder.Text = m_szOptionExportFolder
        ' Reset before showing the dialog so that closing it without OK leaves every global
        ' setting untouched.
        m_frmOptionsInstance.m_bOkay = False

        m_frmOptionsInstance.gpMaxConcurrentWorkers.Enabled = Not m_bOptionExtractIndexPageOnly
        'Sponsor listing is only available for Yellow Pages Singapore
        If m_eCountry = ECountry.Singapore Then
            m_frmOptionsInstance.chkLeadsSponsorAds.Visible = True
            m_frmOptionsInstance.chkLeadsSponsorAds.Checked = m_bLeadsSponsorAds
        Else
            m_frmOptionsInstance.chkLeadsSponsorAds.Visible = False
        End If
        m_frmOptionsInstance.optExtractAllRecords.Enabled = True
        m_frmOptionsInstance.optTotalRecordsMax.Enabled = True
        m_frmOptionsInstance.txtTotalRecordsMax.ReadOnly = False
        m_frmOptionsInstance.m_iTotalRecordsMax = m_iOptionRecordsToExtractMax
        ' A maximum of -1 means extract all records; any other value selects the limit option and
        ' shows the number in the text box.
        If m_iOptionRecordsToExtractMax = -1 Then
            m_frmOptionsInstance.optExtractAllRecords.Checked = True
        Else
            m_frmOptionsInstance.optTotalRecordsMax.Checked = True
            m_frmOptionsInstance.txtTotalRecordsMax.Text = m_iOptionRecordsToExtractMax
        End If
        m_frmOptionsInstance.chkRemoveDupRecord.Checked = m_bOptionRemoveDupRecord

        m_frmOptionsInstance.SetExportMultiItemsDelimitedChar(m_eExportMultiItemsDelimitedChar)
        m_frmOptionsInstance.txtFilterEmails.Text = m_szOptionFilterEmails
        m_frmOptionsInstance.chkCsvIncludeHeaders.Checked = m_bExportCsvIncludeHeaders
        m_frmOptionsInstance.SetupExportColumns(modApp.m_oAppProfile.ExportColumns)
        m_frmOptionsInstance.chkCsvSafeMode.Checked = m_bExportCsvSafeMode

        m_frmOptionsInstance.chkLeadsDetectMobileFriendly.Checked = m_bLeadsDetectMobileFriendly
        m_frmOptionsInstance.chkLeadsDetectFlashBased.Checked = m_bLeadsDetectFlashBased
        m_frmOptionsInstance.chkLeadsGetWebTitle.Checked = m_bLeadsGetWebTitle
        m_frmOptionsInstance.chkLeadsGetWebMetaKeywords.Checked = m_bLeadsGetWebMetaKeywords
        m_frmOptionsInstance.chkLeadsGetWebMetaDesc.Checked = m_bLeadsGetWebMetaDesc
        m_frmOptionsInstance.chkLeadsWhoisInfoLookup.Checked = m_bLeadsWhoisInfoLookup

        m_frmOptionsInstance.UpdateProxyGUI(m_eProxyOption, True)

        ' Each edition offers four worker counts shown on the slider labels; the current count
        ' picks slider position 0 to 3. Example: Pro with 8 workers selects position 2. A count
        ' not in the edition's list, such as 6 under Pro, falls to position 0, and if saved
        ' unchanged becomes 3.
        Select Case m_oLicense.m_eAppEdition
            Case EAppEdition.Lite
                m_frmOptionsInstance.lblWorkerProc0.Text = 2
                m_frmOptionsInstance.lblWorkerProc1.Text = 3
                m_frmOptionsInstance.lblWorkerProc2.Text = 4
                m_frmOptionsInstance.lblWorkerProc3.Text = 5
                Select Case m_iMaxConcurrentWorker
                    Case 2
                        m_frmOptionsInstance.tbrPcPower.Value = 0
                    Case 3
                        m_frmOptionsInstance.tbrPcPower.Value = 1
                    Case 4
                        m_frmOptionsInstance.tbrPcPower.Value = 2
                    Case 5
                        m_frmOptionsInstance.tbrPcPower.Value = 3
                    Case Else
                        m_frmOptionsInstance.tbrPcPower.Value = 0
                End Select
            Case EAppEdition.Pro
                m_frmOptionsInstance.lblWorkerProc0.Text = 3
                m_frmOptionsInstance.lblWorkerProc1.Text = 5
                m_frmOptionsInstance.lblWorkerProc2.Text = 8
                m_frmOptionsInstance.lblWorkerProc3.Text = 10
                Select Case m_iMaxConcurrentWorker
                    Case 3
                        m_frmOptionsInstance.tbrPcPower.Value = 0
                    Case 5
                        m_frmOptionsInstance.tbrPcPower.Value = 1
                    Case 8
                        m_frmOptionsInstance.tbrPcPower.Value = 2
                    Case 10
                        m_frmOptionsInstance.tbrPcPower.Value = 3
                    Case Else
                        m_frmOptionsInstance.tbrPcPower.Value = 0
                End Select
            Case EAppEdition.Unlimited
                m_frmOptionsInstance.lblWorkerProc0.Text = 3
                m_frmOptionsInstance.lblWorkerProc1.Text = 6
                m_frmOptionsInstance.lblWorkerProc2.Text = 10
                m_frmOptionsInstance.lblWorkerProc3.Text = 15
                Select Case m_iMaxConcurrentWorker
                    Case 3
                        m_frmOptionsInstance.tbrPcPower.Value = 0
                    Case 6
                        m_frmOptionsInstance.tbrPcPower.Value = 1
                    Case 10
                        m_frmOptionsInstance.tbrPcPower.Value = 2
                    Case 15
                        m_frmOptionsInstance.tbrPcPower.Value = 3
                    Case Else
                        m_frmOptionsInstance.tbrPcPower.Value = 0
                End Select
        End Select

        m_frmOptionsInstance.chkEnableEmailNotify.Checked = m_bEmailNotifyEnabled
        m_frmOptionsInstance.txtEmailSenderName.Text = m_szEmailSenderName
        m_frmOptionsInstance.txtEmailSender.Text = m_szEmailSenderEmail
        m_frmOptionsInstance.txtEmailRecipients.Text = m_szEmailRecipientEmails
        m_frmOptionsInstance.txtEmailSmtp.Text = m_szEmailSmtpServer
        m_frmOptionsInstance.txtEmailPort.Text = m_szEmailSmtpPort
        m_frmOptionsInstance.txtEmailUsername.Text = m_szEmailUsername
        m_frmOptionsInstance.txtEmailPassword.Text = m_szEmailPassword
        m_frmOptionsInstance.chkEmailSSLEnabled.Checked = m_bEmailSSL
        m_frmOptionsInstance.txtEmailSubject.Text = m_szEmailSubject
        m_frmOptionsInstance.txtEmailBody.Text = m_szEmailBody

        m_frmOptionsInstance.ShowDialog()

        ' Everything below runs only when the dialog sets its OK flag; otherwise the dialog's
        ' edits are discarded.
        If m_frmOptionsInstance.m_bOkay = True Then
            'send the configurations to the singleton module
            m_bOptionExtractIndexPageOnly = m_frmOptionsInstance.optExtractModeFast.Checked
            m_bOptionWebsiteGenericExtract = m_frmOptionsInstance.chkWebsiteGenericExtract.Checked
            m_iOptionRecordsToExtractMax = m_frmOptionsInstance.m_iTotalRecordsMax
            m_bOptionRemoveDupRecord = m_frmOptionsInstance.chkRemoveDupRecord.Checked

            ' The duplicate record tool menu item is shown only while duplicate removal is on.
            mnuToolDuplicateRecord.Visible = m_bOptionRemoveDupRecord
            m_bOptionYPIndexPageTextLog = m_frmOptionsInstance.chkIndexPageTextLog.Checked
            m_bOptionYPIndexPageImageLog = m_frmOptionsInstance.chkIndexPageImageLog.Checked
            m_szOptionExportFolder = m_frmOptionsInstance.txtExportFolder.Text.Trim
            m_eOptionExportFormat = m_frmOptionsInstance.cboExportTo.SelectedIndex
            m_szOptionFilterEmails = m_frmOptionsInstance.txtFilterEmails.Text.Trim
            ' Normalises the filter list before splitting: the delimiter constant becomes a comma
            ' and the strip constant is removed. Replace makes one left-to-right pass, so the loop
            ' repeats until no empty-entry sequence is left.
            m_szOptionFilterEmails = m_szOptionFilterEmails.Replace(FILTER_EMAILS_DELIMITER, ",").Replace(FILTER_EMAILS_STRIP, "")
            Do While m_szOptionFilterEmails.IndexOf(FILTER_EMAILS_EMPTY_ENTRY) >= 0
                m_szOptionFilterEmails = m_szOptionFilterEmails.Replace(FILTER_EMAILS_EMPTY_ENTRY, ",")
            Loop
            Dim aryEmails() As String = m_szOptionFilterEmails.Split(","c)
            m_alFilterEmails.Clear()
            For Each strToken In aryEmails
                strToken = strToken.Trim(" ")
                If strToken <> String.Empty Then
                    If m_alFilterEmails.Contains(strToken) = False Then
                        m_alFilterEmails.Add(strToken)
                    End If
                End If
            Next

            m_eExportCsvValueSeparator = m_frmOptionsInstance.cboCsvValueSeparator.SelectedIndex
            m_bExportCsvIncludeHeaders = m_frmOptionsInstance.chkCsvIncludeHeaders.Checked
            m_bExportCsvSafeMode = m_frmOptionsInstance.chkCsvSafeMode.Checked

            ' Builds a comma-separated list of checked export fields in list order. Example: with
            ' the first and third of three items checked the result is "first,third"; with none
            ' checked it stays empty.
            m_szOptionExportFields = String.Empty
            For i As Integer = 0 To m_frmOptionsInstance.chklstExportFields.Items.Count - 1
                If m_frmOptionsInstance.chklstExportFields.GetItemChecked(i) = True Then
                    If m_szOptionExportFields = String.Empty Then
                        m_szOptionExportFields = m_frmOptionsInstance.chklstExportFields.Items(i)
                    Else
                        m_szOptionExportFields = m_szOptionExportFields & "," & m_frmOptionsInstance.chklstExportFields.Items(i)
                    End If
                End If
            Next

            ' Inverse of the mapping used when opening: slider positions 0 to 3 become the
            ' edition's worker counts. Example: Unlimited at position 1 gives 6 workers. An
            ' edition outside the three cases leaves the count unchanged.
            Select Case m_oLicense.m_eAppEdition
                Case EAppEdition.Lite
                    Select Case m_frmOptionsInstance.tbrPcPower.Value
                        Case 0
                            m_iMaxConcurrentWorker = 2
                        Case 1
                            m_iMaxConcurrentWorker = 3
                        Case 2
                            m_iMaxConcurrentWorker = 4
                        Case 3
                            m_iMaxConcurrentWorker = 5
                    End Select
                Case EAppEdition.Pro
                    Select Case m_frmOptionsInstance.tbrPcPower.Value
                        Case 0
                            m_iMaxConcurrentWorker = 3
                        Case 1
                            m_iMaxConcurrentWorker = 5
                        Case 2
                            m_iMaxConcurrentWorker = 8
                        Case 3
                            m_iMaxConcurrentWorker = 10
                    End Select
                Case EAppEdition.Unlimited
                    Select Case m_frmOptionsInstance.tbrPcPower.Value
                        Case 0
                            m_iMaxConcurrentWorker = 3
                        Case 1
                            m_iMaxConcurrentWorker = 6
                        Case 2
                            m_iMaxConcurrentWorker = 10
                        Case 3
                            m_iMaxConcurrentWorker = 15
                    End Select
            End Select

            m_eExportMultiItemsDelimitedChar = m_frmOptionsInstance.cboExportMultiItemsDelimitedChar.SelectedIndex
            ' Called right after the delimiter index is stored so the derived delimiter is
            ' refreshed from the new choice.
            UpdateExportMultiItemsDelimitedChar()

            m_bLeadsSponsorAds = m_frmOptionsInstance.chkLeadsSponsorAds.Checked

            m_bLeadsDetectMobileFriendly = m_frmOptionsInstance.chkLeadsDetectMobileFriendly.Checked
            m_bLeadsDetectFlashBased = m_frmOptionsInstance.chkLeadsDetectFlashBased.Checked
            m_bLeadsGetWebTitle = m_frmOptionsInstance.chkLeadsGetWebTitle.Checked
            m_bLeadsGetWebMetaKeywords = m_frmOptionsInstance.chkLeadsGetWebMetaKeywords.Checked
            m_bLeadsGetWebMetaDesc = m_frmOptionsInstance.chkLeadsGetWebMetaDesc.Checked
            m_bLeadsWhoisInfoLookup = m_frmOptionsInstance.chkLeadsWhoisInfoLookup.Checked

            DisplayProjectStatGUIHandler()
            ' The option in force at this point decides which proxy settings are kept; settings
            ' belonging to the other modes are cleared so the options file written below does not
            ' carry stale values.
            Select Case m_eProxyOption
                Case EProxyOption.None
                    m_szProxyCustIP = String.Empty
                    m_szProxyCustPort = String.Empty
                    m_bProxyCustLogin = False
                    m_szProxyCustLoginId = String.Empty
                    m_szProxyCustLoginPwd = String.Empty
                    m_szProxyListPath = String.Empty
                    m_bProxyListUpdateStatus = False
                    m_bProxyListLowProxyCountWarning = False
                    m_bProxyListNoIERunning = False

                Case EProxyOption.Custom
                    m_szProxyCustIP = m_frmOptionsInstance.txtProxyCustIP.Text.Trim
                    m_szProxyCustPort = m_frmOptionsInstance.txtProxyCustPort.Text.Trim
                    m_bProxyCustLogin = m_frmOptionsInstance.chkProxyCustLogin.Checked
                    If m_bProxyCustLogin = True Then
                        m_szProxyCustLoginId = m_frmOptionsInstance.txtProxyCustLoginId.Text.Trim
                        m_szProxyCustLoginPwd = m_frmOptionsInstance.txtProxyCustLoginPwd.Text
                    Else
                        m_szProxyCustLoginId = String.Empty
                        m_szProxyCustLoginPwd = String.Empty
                    End If
                    ' Custom mode builds the in-use address from IP and port, adding login id and
                    ' password when login is on, all joined by the separator: four parts with
                    ' login, two without. Note that the proxy password is not trimmed here.
                    If m_bProxyCustLogin = True Then
                        m_szProxyInUseAddress = m_szProxyCustIP & PROXY_ADDRESS_SEPARATOR & m_szProxyCustPort & PROXY_ADDRESS_SEPARATOR & m_szProxyCustLoginId & PROXY_ADDRESS_SEPARATOR & m_szProxyCustLoginPwd
                    Else
                        m_szProxyInUseAddress = m_szProxyCustIP & PROXY_ADDRESS_SEPARATOR & m_szProxyCustPort
                    End If
                    m_szProxyListPath = String.Empty
                    m_bProxyListUpdateStatus = False
                    m_bProxyListLowProxyCountWarning = False
                    m_bProxyListNoIERunning = False

                Case EProxyOption.List
                    m_szProxyCustIP = String.Empty
                    m_szProxyCustPort = String.Empty
                    m_bProxyCustLogin = False
                    m_szProxyCustLoginId = String.Empty
                    m_szProxyCustLoginPwd = String.Empty
                    m_szProxyListPath = m_frmOptionsInstance.txtProxyListPath.Text.Trim
                    m_bProxyListUpdateStatus = m_frmOptionsInstance.chkProxyListUpdateStatus.Checked
                    m_bProxyListLowProxyCountWarning = m_frmOptionsInstance.chkProxyListLowProxyCountWarning.Checked
                    m_bProxyListNoIERunning = m_frmOptionsInstance.chkProxyListNoIERunning.Checked

            End Select


            m_bEmailNotifyEnabled = m_frmOptionsInstance.chkEnableEmailNotify.Checked
            m_szEmailSenderName = m_frmOptionsInstance.txtEmailSenderName.Text.Trim
            m_szEmailSenderEmail = m_frmOptionsInstance.txtEmailSender.Text.Trim
            m_szEmailRecipientEmails = m_frmOptionsInstance.txtEmailRecipients.Text.Trim
            m_szEmailSmtpServer = m_frmOptionsInstance.txtEmailSmtp.Text.Trim
            m_szEmailSmtpPort = m_frmOptionsInstance.txtEmailPort.Text.Trim
            m_szEmailUsername = m_frmOptionsInstance.txtEmailUsername.Text.Trim
            m_szEmailPassword = m_frmOptionsInstance.txtEmailPassword.Text.Trim
            m_bEmailSSL = m_frmOptionsInstance.chkEmailSSLEnabled.Checked
            m_szEmailSubject = m_frmOptionsInstance.txtEmailSubject.Text.Trim
            m_szEmailBody = m_frmOptionsInstance.txtEmailBody.Text.Trim

            ' Settings are written to the options file before any restart so the new instance
            ' starts with them.
            WriteOptionsFile()
            ' Restart: Exit and the new process launch are wrapped separately so a failure in one
            ' does not skip the other; Exit returns to this method, so the lines after it still
            ' run.
            If m_bForceRestartApp = True Then
                Try
                    Application.Exit()
                Catch ex As Exception

                End Try
                Try
                    System.Diagnostics.Process.Start(Application.ExecutablePath)
                Catch ex As Exception

                End Try
            End If
            DisplayTimerStatus()
            'destroy the proxy window if the proxy connection mode changed
            If m_eProxyOption <> eProxyMode Then
                If m_frmProxyBrowser Is Nothing = False Then
                    m_frmProxyBrowser.Close()
                    m_frmProxyBrowser.Dispose()
                    m_frmProxyBrowser = Nothing
                End If
            End If

            UpdateReadyStatus()
        End If

    End Sub

    Private Sub mnuHelpPCInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Opens the PC info folder through the shell when it exists; if the folder is missing
        ' nothing happens.
        If Directory.Exists(Application.StartupPath & PATH_PCINFO_FOLDER) Then
            Dim pi As New ProcessStartInfo
            pi.FileName = Application.StartupPath & PATH_PCINFO_FOLDER
            pi.WindowStyle = ProcessWindowStyle.Normal
            System.Diagnostics.Process.Start(pi)
        End If
    End Sub

End Class
