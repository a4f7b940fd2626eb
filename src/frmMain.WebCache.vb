Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Data.OleDb
Imports System.Threading

Imports YelloCore.modGlobal
Imports BribeNia.ModGlobal

#Region "Publisher Web Cache"

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Fields"

    Private m_oTrialEditionForm As YelloCore.frmTrialEdition

    Private m_oYellowPagesScrape As clsYellowPagesScrape
    Private m_oYPScrapeCache As clsYPScrapeCache

    ''' <summary>
    ''' Per-slot request state indexed by the e argument of RequestHTMLPage. Each slot's event, page
    ''' and status are read there after the wait, so every index passed in must be within the bounds
    ''' of all three arrays.
    ''' </summary>
    Private m_eventCacheRequest() As System.Threading.AutoResetEvent
    Private m_rHtmlPage() As String
    Private m_eHTTPINET_STATUS() As YelloCore.modGlobal.HTTPINET_STATUS

    'declare these here. The index page request is the only one using them
    Private m_eventCacheRequestContinue As System.Threading.AutoResetEvent
    Private m_rHtmlPageContinue As String
    Private m_eHTTPINET_STATUSContinue As YelloCore.modGlobal.HTTPINET_STATUS

    ''' <summary>
    ''' Used only by the e = -99 request in RequestHTMLPage, kept apart from the per-slot arrays and
    ''' the -1 fields so the two special requests never share state.
    ''' </summary>
    Private m_eventCacheRequestAddNew As System.Threading.AutoResetEvent
    Private m_rHtmlPageAddNew As String
    Private m_eHTTPINET_STATUSAddNew As YelloCore.modGlobal.HTTPINET_STATUS

#End Region

#Region "Extraction"

    ''' <summary>
    ''' Rebuilds the status grid from extractions saved in the cache and sets m_eAppState from what
    ''' it finds. If the cache reports no completed extractions, the waiting-records file and the
    ''' cache files are cleared and the app returns to EAS_READY.
    ''' </summary>
    Private Sub ExtractYellowPagesData()
        Try
            Dim bAllRecordsExtracted As Boolean = True
            Dim aExtractionsCompleted As ArrayList = New ArrayList
            Dim oExtractionCompleted As YelloCore.clsExtraction

            Dim oCultureInfoEnUS As New System.Globalization.CultureInfo(FORMAT_DATE_TIME_CULTURE_INFO_EN_US)


            If m_oYPScrapeCache.CompleteExtractions(aExtractionsCompleted) = YelloCore.modGlobal.ErrorCode.ERROR_SUCCESS Then
                'go through each to see if we extracted all the data
                For Each oExtractionCompleted In aExtractionsCompleted
                    With oExtractionCompleted

                        Me.DoStatusText(FORMAT_SCRAPE_STATIC + CStr(oExtractionCompleted.m_iId))

                        Select Case .m_eState
                            Case EKeywordsScrapeState.EKS_EXTRACTED_ALL_RECORDS        'we got everything there was to get
                                ' m_iTotalRecords adds up unique counts in grid order, so each
                                ' row's total column is a running sum. For example, rows with 120
                                ' and 80 uniques show totals of 120 and 200.
                                m_iTotalRecords += .m_iRecordsExtractedUnique
                                ' A negative expected count is shown as not available rather than
                                ' as the number.
                                Me.dgExtractionStatus.Rows.Add( _
                                            .m_iId, _
                                            StripProxy(.m_szUrlBase), _
                                               .m_szName, _
                                                    .m_szPageStart, _
                                                        .m_szPageEnd, _
                                                            .m_dtStart.ToString(FORMAT_DATE_TIME_US_FULL, oCultureInfoEnUS), _
                                                                IIf(.m_iRecordsExpected < 0, FORMAT_NOT_AVAILABLE, .m_iRecordsExpected.ToString), _
                                                                    .m_iRecordsExtracted, _
                                                                        .m_iRecordsExtractedUnique, _
                                                                            m_iTotalRecords, FORMAT_NOT_AVAILABLE, FORMAT_COMPLETED_WITH_NO_ERROR, FORMAT_NOT_AVAILABLE)
                                'give this row a color, to signify it was added from the cache
                                Me.dgExtractionStatus.Rows(Me.dgExtractionStatus.Rows.Count - 1).DefaultCellStyle.BackColor = Color.LawnGreen

                            Case EKeywordsScrapeState.EKS_ALL_RECORDS_NOT_EXTRACTED
                                bAllRecordsExtracted = False

                                ' The copy must come before the waiting-on-disk calls and before
                                ' the total below, because from here on the counts are read from
                                ' m_oExtractionCompleted and not from the cached entry.
                                .CopyTo(m_oExtractionCompleted)

                                'determine if we extracted on this last page
                                If m_oYellowPagesScrape.IsExtractedDataWaitingOnDisk(System.Windows.Forms.Application.StartupPath + FILENAME_WAITING_RECORDS_ON_DISK) = YelloCore.modGlobal.ErrorCode.ERROR_SUCCESS Then
                                    ' Both calls pass fields of m_oExtractionCompleted, so they
                                    ' have to run after CopyTo and before those fields are added
                                    ' to the total and shown in the row.
                                    m_oYellowPagesScrape.m_aRecordsExtractedUnique(True, m_oExtractionCompleted.m_iRecordsExtracted)

                                    m_oYellowPagesScrape.m_aRecordsExtractedUnique(False, m_oExtractionCompleted.m_iRecordsExtractedUnique)
                                    'empty the array where we keep track of uniques
                                    m_oYellowPagesScrape.DeleteWaitingOnDisk()


                                End If


                                ' Uses the copy's unique count, so whatever the waiting-on-disk
                                ' step left in it is what gets added to the total.
                                m_iTotalRecords += m_oExtractionCompleted.m_iRecordsExtractedUnique


                                ' The only difference between the two branches is the next-URL
                                ' column, which is not available when there is no next page to
                                ' restart from.
                                If .m_szUrlNext = FORMAT_NOT_AVAILABLE Then
                                    'either a regualr k watchers without category name (i.e keywords only search)
                                    'or this is a City,State or a Category search that only ends on an error and not after checking the URL start page
                                    Me.dgExtractionStatus.Rows.Add( _
                                                    .m_iId, _
                                                    StripProxy(.m_szUrlBase), _
                                                       .m_szName, _
                                                            .m_szPageStart, _
                                                                .m_szPageEnd, _
                                                                    .m_dtStart.ToString(FORMAT_DATE_TIME_US_FULL, oCultureInfoEnUS), _
                                                                        .m_iRecordsExpected, _
                                                                            m_oExtractionCompleted.m_iRecordsExtracted, _
                                                                                m_oExtractionCompleted.m_iRecordsExtractedUnique, _
                                                                                    m_iTotalRecords, _
                                                                                    FORMAT_NOT_AVAILABLE, FORMAT_COMPLETED_WITH_ERRORS, FORMAT_NOT_AVAILABLE)
                                Else
                                    Me.dgExtractionStatus.Rows.Add( _
                                                .m_iId, _
                                                StripProxy(.m_szUrlBase), _
                                                   .m_szName, _
                                                        .m_szPageStart, _
                                                            .m_szPageEnd, _
                                                                .m_dtStart.ToString(FORMAT_DATE_TIME_US_FULL, oCultureInfoEnUS), _
                                                                    .m_iRecordsExpected, _
                                                                        m_oExtractionCompleted.m_iRecordsExtracted, _
                                                                            m_oExtractionCompleted.m_iRecordsExtractedUnique, _
                                                                                m_iTotalRecords, _
                                                                                m_oUrlTools.StripProxyNext(.m_szUrlNext), FORMAT_COMPLETED_WITH_ERRORS, FORMAT_NOT_AVAILABLE)
                                End If

                                'give this row a color, to signify it was added from the cache, add to color to indicate added from cache and has errors
                                Me.dgExtractionStatus.Rows(Me.dgExtractionStatus.Rows.Count - 1).DefaultCellStyle.BackColor = Color.PeachPuff

                                'add a handler, so we have the ability to restart from here
                                Me.AddHandler_DoubleClick(m_oExtractionCompleted.m_szUrlNext)

                            ' This test reads m_oExtractionCompleted before this entry is copied
                            ' into it, so it sees whatever an earlier entry or the previous run
                            ' left there.
                            Case EKeywordsScrapeState.ENS_NOT_EXTRACTED
                                If m_oExtractionCompleted.m_szUrlNext = String.Empty Then

                                    'extraction did not complete - dont' add anything but set to NO
                                    bAllRecordsExtracted = False

                                    .CopyTo(m_oExtractionCompleted)

                                    Me.dgExtractionStatus.Rows.Add( _
                                                    .m_iId, _
                                                    StripProxy(.m_szUrlBase), _
                                                       .m_szName, _
                                                        .m_szPageStart, _
                                                            .m_szPageEnd, _
                                                                FORMAT_NOT_AVAILABLE, _
                                                                    FORMAT_NOT_AVAILABLE, _
                                                                        FORMAT_NOT_AVAILABLE, _
                                                                            FORMAT_NOT_AVAILABLE, FORMAT_NOT_AVAILABLE, m_oUrlTools.StripProxyNext(.m_szUrlNext), FORMAT_COMPLETED_WITH_ERRORS, FORMAT_NOT_AVAILABLE)
                                    'give this row a color, to signify it was added from the cache
                                    Me.dgExtractionStatus.Rows(Me.dgExtractionStatus.Rows.Count - 1).DefaultCellStyle.BackColor = Color.PeachPuff

                                    'add a handler, so we have the ability to restart from here
                                    Me.AddHandler_DoubleClick(m_oExtractionCompleted.m_szUrlNext)
                                Else
                                    'extraction did not complete - dont' add anything but set to NO
                                    bAllRecordsExtracted = False

                                    ' This branch does no CopyTo and adds no double-click handler,
                                    ' so the row shows as not completed and offers no restart
                                    ' point.
                                    Me.dgExtractionStatus.Rows.Add( _
                                                    .m_iId, _
                                                    StripProxy(.m_szUrlBase), _
                                                       .m_szName, _
                                                        .m_szPageStart, _
                                                            .m_szPageEnd, _
                                                                FORMAT_NOT_AVAILABLE, _
                                                                    FORMAT_NOT_AVAILABLE, _
                                                                        FORMAT_NOT_AVAILABLE, _
                                                                            FORMAT_NOT_AVAILABLE, FORMAT_NOT_AVAILABLE, FORMAT_NOT_AVAILABLE, FORMAT_NOT_COMPLETED, FORMAT_NOT_AVAILABLE)
                                End If
                        End Select

                        ' Lets the grid repaint between rows while a long cache is being loaded.
                        System.Windows.Forms.Application.DoEvents()
                    End With
                Next

                'set flag so, actions can happen such as continueing with the extraction in the background
                If Not bAllRecordsExtracted Then
                    ' RequestHTMLPage sleeps in a loop while the state is EAS_NOT_RUNNING, so any
                    ' request in flight stays paused until the state changes.
                    m_eAppState = EAppState.EAS_NOT_RUNNING

                    Me.btnStart.Text = FORMAT_DOUBLE_CLICK_TO_CONTINUE
                    ' Whether the FILENAME_CNETCMD file exists decides which controls are enabled
                    ' and whether the auto-continue message appears. The message names the last
                    ' entry copied into m_oExtractionCompleted.
                    If IO.File.Exists(System.Windows.Forms.Application.StartupPath + FILENAME_CNETCMD) Then
                        Me.EnableControls(False, False, False, True, False, True, True, False, True)
                        MsgBox(FORMAT_MSGBOX_PARTIAL_EXTRACTION_PLEASE_WAIT_AUTO_CONTINUE_A + m_oExtractionCompleted.m_szName + FORMAT_MSGBOX_PARTIAL_EXTRACTION_PLEASE_WAIT_AUTO_CONTINUE_B, MsgBoxStyle.Information, m_szAppProductName)
                    Else
                        Me.EnableControls(False, False, False, False, False, True, True, False, False)
                    End If

                Else

                    ' When every record was extracted, the run is treated as having reached the
                    ' licence limit. The state becomes EAS_EXPIRED and only the settings button is
                    ' re-enabled here.
                    If m_oLicense.m_eLicenseMode = ELicenseMode.ELM_TRIAL Then
                        MsgBox(FORMAT_MSGBOX_PARTIAL_EXTRACTION_LICENCE_EXPIRED_LIMIT_REACH, MsgBoxStyle.Information, m_szAppProductName)
                    Else
                        MsgBox(FORMAT_MSGBOX_PARTIAL_EXTRACTION_LICENCE_EXPIRED_YOUR_ARE_REG, MsgBoxStyle.Information, m_szAppProductName)
                    End If

                    Me.btnSettings.Enabled = True
                    m_eAppState = EAppState.EAS_EXPIRED
                End If
            Else
                ' Failure to delete the file is ignored, so clearing the cache and resetting to
                ' ready still goes ahead.
                If IO.File.Exists(System.Windows.Forms.Application.StartupPath + FILENAME_WAITING_RECORDS_ON_DISK) Then
                    'empty the array where we keep track of uniques
                    Try
                        IO.File.Delete(System.Windows.Forms.Application.StartupPath + FILENAME_WAITING_RECORDS_ON_DISK)
                    Catch ex As Exception

                    End Try
                End If
                'delete all files in cache
                DeleteAllYPCacheFiles()
                Me.EnableControls(True, True, True, True, False, True, True, True, True)
                m_eAppState = EAppState.EAS_READY

            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Edition/Trial"

    ''' <summary>
    ''' This sub first creates and displays the edition form which holds info on how to tell which edition
    ''' and keeps showing it until an edition is chosen
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChooseEdition()
        ' The form is created once and reused. Its rows are cleared on every call so that repeated
        ' calls do not add duplicate rows.
        If m_oTrialEditionForm Is Nothing Then
            m_oTrialEditionForm = New YelloCore.frmTrialEdition
        End If

        Dim iRowIndex As Integer = 0
        m_oTrialEditionForm.dgvEdition.Rows.Clear()

        ' Header labels are assigned by row index in this same order. Any row added or moved here
        ' needs its header line moved to match.
        m_oTrialEditionForm.dgvEdition.Rows.Add("", "")
        m_oTrialEditionForm.dgvEdition.Rows.Add(5, "")
        m_oTrialEditionForm.dgvEdition.Rows.Add(5, 10)
        m_oTrialEditionForm.dgvEdition.Rows.Add(FILE_EDITION_PRELICENCE, FILE_EDITION_PRELICENCE)
        m_oTrialEditionForm.dgvEdition.Rows(iRowIndex).HeaderCell.Value = FORMAT_TRIAL_EDITION

        iRowIndex += 1
        m_oTrialEditionForm.dgvEdition.Rows(iRowIndex).HeaderCell.Value = FORMAT_PRELICENCE_PREV_PURCHASED_DES

        iRowIndex += 1
        m_oTrialEditionForm.dgvEdition.Rows(iRowIndex).HeaderCell.Value = FORMAT_PRELICENCE_HAVE_PURCHASED_REV

        iRowIndex += 1
        m_oTrialEditionForm.dgvEdition.Rows(iRowIndex).HeaderCell.Value = FORMAT_PRELICENCE_DONT_HAVENT_PURCHASED

        iRowIndex += 1
        ' The price row is added only when all three prices are non-empty, though only the first
        ' two are displayed.
        If m_oNewVersion.m_szAppEditionPrice0 <> String.Empty AndAlso _
            m_oNewVersion.m_szAppEditionPrice1 <> String.Empty AndAlso _
                m_oNewVersion.m_szAppEditionPrice2 <> String.Empty Then
            m_oTrialEditionForm.dgvEdition.Rows.Add(FORMAT_PLATIN_ONLINE_PRICE + m_oNewVersion.m_szAppEditionPrice0 + FORMAT_PLATIN_ONLINE_PRICE_PRINT, FORMAT_PLATIN_ONLINE_PRICE + m_oNewVersion.m_szAppEditionPrice1 + FORMAT_PLATIN_ONLINE_PRICE_PRINT)
            m_oTrialEditionForm.dgvEdition.Rows(iRowIndex).HeaderCell.Value = FORMAT_PLATIN_ONLINE
            iRowIndex += 1
        End If

        ' Keeps showing the dialog until an edition other than pre-licence is chosen. m_bExit ends
        ' the whole application. For pre-licence, settings are opened; if the licence is still
        ' trial, the title is updated and the dialog shown again. Otherwise the sub returns
        ' without setting m_eAppEdition or hiding the form.
        While (1 = 1)
            m_oTrialEditionForm.ShowDialog()
            If m_oTrialEditionForm.m_bExit Then
                End
            ElseIf m_oTrialEditionForm.m_eTrialEdition <> ELicenseMode.ELM_PRE_LICENSE Then
                Exit While
            Else
                ' Lets the closed dialog finish processing before the settings handler runs.
                Application.DoEvents()
                mnuOptionsSettings_Click(Nothing, Nothing)
                If m_oLicense.m_eLicenseMode = ELicenseMode.ELM_TRIAL Then
                    Me.Text = m_szAppProductName + FORMAT_LBL_TRIAL_VERSION_OF + m_szAppProductVersion
                Else
                    Exit Sub
                End If
            End If

        End While

        'set the type of app we are to perform
        m_oLicense.m_eAppEdition = m_oTrialEditionForm.m_eTrialEdition

        m_oTrialEditionForm.Hide()

    End Sub
#End Region

    ''' <summary>
    ''' Fetches one page through the helper process started with Shell, then waits up to 70 seconds
    ''' on the event for the slot chosen by e. e = -1 is the continue page and tries the cache
    ''' folder first, e = -99 is the add-new page, and any other value indexes the per-slot arrays.
    ''' The slot's page and status fields are only read here, so something else must fill them
    ''' before its event is set. ERROR_SUCCESS is returned even when the status is not 200, so
    ''' callers must check HTTPStatus.
    ''' </summary>
    Private Function RequestHTMLPage(ByVal e As Integer, ByVal URLBase As String, ByVal URLNext As String, ByRef URLCreated As String, ByRef HTTPStatus As YelloCore.modGlobal.HTTPINET_STATUS, ByVal useProxy As Boolean, ByVal isChildWindowToCNet As Boolean) As YelloCore.modGlobal.ErrorCode

        Dim dtProxyUsed As Date
        Dim iRecordsExtractedUnique As Integer
        Try
            Dim pathTempDirectoryName As String
            Dim iWindowHandle As Integer = -1
            Dim strURLPage As String = String.Empty
            Dim strPathHTMLPage As String
            Dim strProxy As String = ""
            ' The loop runs while this count is at least 0, so a start of 5 allows six attempts.
            ' Only the manual proxy option counts down. Every other option leaves after its first
            ' attempt.
            Dim iProxyListCount As Integer = 5
            Dim strEXEWindowName As String = m_oUrlTools.GetWindowName().Replace(FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES, FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES_REPLACE)
            Dim iStatus As YelloCore.modGlobal.ErrorCode
            Dim bCheckSpider As Boolean = False

            'if we are re-extracting a category or city page set reatry to 5
            If isChildWindowToCNet Then
                iProxyListCount = 5
            ElseIf m_bOptionExtractIndexPageOnly AndAlso m_eProxyOption = EProxyOption.PS_MANUAL Then
                ' With index-only extraction and manual proxies, the attempt count is the proxy
                ' count plus one. For example, 3 proxies give 4 attempts.
                iProxyListCount = m_dicProxyList.Count
            Else
                iProxyListCount = 5
            End If

            Do
                'just wait here while the extraction is not running
                While m_eAppState = EAppState.EAS_NOT_RUNNING
                    ' This is the pause point: setting m_eAppState to EAS_NOT_RUNNING holds every
                    ' request here, checking every 2 seconds.
                    System.Threading.Thread.Sleep(2000)
                End While


                ' A maximum below 1 means no record limit. iRecordsExtractedUnique receives the
                ' current unique count from the call.
                If m_iOptionRecordsToExtractMax >= 1 AndAlso m_oYellowPagesScrape.m_aRecordsExtractedUnique(False, iRecordsExtractedUnique) = ErrorCode.ERROR_SUCCESS Then
                    If iRecordsExtractedUnique >= m_iOptionRecordsToExtractMax Then
                        Return ErrorCode.EC_RECORDS_EXTRACTED_REACH_THRESHOLD
                    End If
                End If

                DeleteYPCache(False, False)

                ' The double-quote constant separates the helper's command-line arguments below. A
                ' raw one inside a URL would split an argument, so it is swapped out first.
                URLNext = URLNext.Replace(FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES, FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES_REPLACE)
                URLBase = URLBase.Replace(FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES, FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES_REPLACE)

                'Replace Double Quotes to work around VBScripts and DBNull
                If URLNext = String.Empty Then
                    ' The helper always receives a non-empty next-URL argument.
                    URLNext = FORMAT_ZERO_LENGTH_STRING_PREVENTS_DBNULL
                End If

                ' strURLPage carries the proxy address passed to the helper. When no proxy
                ' applies, it carries the placeholder value instead.
                If isChildWindowToCNet Then
                    strURLPage = FORMAT_CNETEXE_OUTPUT_ZERO_LENGTH_KEYWORDS_USED
                ElseIf m_eProxyOption = EProxyOption.PS_MANUAL Then
                    'get a proxy from the list of yellow pages proxys to start with
                    'as this was a manual type of extraction
                    iStatus = ReplaceProxyServerWithAvailable(e)
                    If iStatus = ErrorCode.ERROR_SUCCESS Then
                        'we got a proxy
                        strURLPage = m_szProxyInUseAddress
                        ' Recorded so the proxy stats row can show when this proxy was used.
                        dtProxyUsed = Now()
                    ElseIf iStatus = ErrorCode.EC_PROXIES_EXPIRED Then
                        'we have proxies to use but they have been used up, so 
                        'we need to delay here until we can get another one
                        'sleep the thread until the proxy monitor puts one back online, then ask for it again
                        While GetActiveProxyCount() = 0
                            Threading.Thread.Sleep(5000)
                        End While
                        Continue Do
                    End If
                ElseIf m_eProxyOption = EProxyOption.PS_AUTOMATIC Then
                    strURLPage = m_szProxyInUseAddress
                Else
                    'a proxy is not used
                    strURLPage = FORMAT_CNETEXE_OUTPUT_ZERO_LENGTH_KEYWORDS_USED

                End If

                ' A page saved in the cache folder before an interrupted run is reused as if it
                ' had been fetched with status 200, and no helper is started.
                If e = -1 Then
                    'first see if the page was given to us towards the end of extraction just before the
                    'extraction was interrupted
                    'if page index read from cache folder then return 200
                    If ReadHtmlPageFromCacheFolder(m_oUrlTools.StripProxyBase(m_oExtractionCompleted.m_szUrlBase), m_oUrlTools.StripProxyNext(m_oExtractionCompleted.m_szUrlNext), URLCreated) = ErrorCode.ERROR_SUCCESS Then
                        'set the response to be 200, so it proceed to extract from the page
                        HTTPStatus = HTTPINET_STATUS.STATUS_OK
                    Else
                        If m_bOptionYPIndexPageImageLog Then
                            ' The folder name includes the current time, so requests made at
                            ' different times write to separate folders.
                            pathTempDirectoryName = System.Windows.Forms.Application.StartupPath + SUBDIRECTORY_ASPX_POSTBACKS + Now.ToString(FORMAT_DATE_TIME_US)
                            'create a temp folder to dump pagenext for each thread
                            If Not IO.Directory.Exists(pathTempDirectoryName) Then
                                IO.Directory.CreateDirectory(pathTempDirectoryName)
                            End If

                            strPathHTMLPage = pathTempDirectoryName + FORMAT_HTML_PAGE_NAME_ES1_THREAD + m_oUrlTools.StripProxyBase(URLBase) + FORMAT_HTML_PAGE_NAME_ES1_THREAD_END + m_oUrlTools.StripProxyNext(URLBase) + FORMAT_HTML_PAGE_NAME_ES1_THREAD_EXT
                            strPathHTMLPage = strPathHTMLPage.Replace(FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES, FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES_REPLACE)
                            'remove any page left over from a previous request
                            If IO.File.Exists(strPathHTMLPage) Then
                                Try
                                    IO.File.Delete(strPathHTMLPage)
                                Catch ex As Exception

                                End Try
                            End If
                        Else
                            strPathHTMLPage = ""
                        End If

                        bCheckSpider = False
                        ' Shell returns the helper's process id, which is what KillProcess
                        ' receives if the wait times out.
                        iWindowHandle = Shell(System.Windows.Forms.Application.StartupPath & FILENAME_CNET_WININET_CMD & CStr(m_iMainWindowHandle) & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & CStr(e) & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & URLBase & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & URLNext & FILENAME_VB_SCRIPTS_WORKAROUND_PROXY & strProxy & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & IIf(useProxy, FORMAT_TRUE, "") & FILENAME_VB_SCRIPTS_WORKAROUND_HTML_PAGE & strPathHTMLPage & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & strURLPage & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & strEXEWindowName & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & IIf(bCheckSpider, FILENAME_TRAPPED_CHECKED, "") & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & m_szUserAgent1, AppWinStyle.MinimizedNoFocus, False)
                        'we must wait for this thread to complete before we let the main thread continue as the IE must finish using this thread before
                        'we can use the result

                        If Not m_eventCacheRequestContinue.WaitOne(70000) Then
                            'this is a work around to stop the 70 sec pause
                            'if a page is not coming back and is being forced back
                            KillProcess(iWindowHandle)
                        End If
                        ' After a timeout these fields still hold whatever was last stored in
                        ' them.
                        URLCreated = m_rHtmlPageContinue
                        'HTTPStatus is a number
                        HTTPStatus = m_eHTTPINET_STATUSContinue
                    End If
                ElseIf e = -99 Then
                    If m_bOptionYPIndexPageImageLog Then
                        pathTempDirectoryName = System.Windows.Forms.Application.StartupPath + SUBDIRECTORY_ASPX_POSTBACKS + Now.ToString(FORMAT_DATE_TIME_US)
                        'create a temp folder to dump pagenext for each thread
                        If Not IO.Directory.Exists(pathTempDirectoryName) Then
                            IO.Directory.CreateDirectory(pathTempDirectoryName)
                        End If

                        strPathHTMLPage = pathTempDirectoryName + FORMAT_HTML_PAGE_NAME_ES1_CONTINUE + m_oUrlTools.StripProxyBase(URLBase) + FORMAT_HTML_PAGE_NAME_ES1_THREAD_END + m_oUrlTools.StripProxyNext(URLBase) + FORMAT_HTML_PAGE_NAME_ES1_CONTINUE_EXT
                        strPathHTMLPage = strPathHTMLPage.Replace(FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES, FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES_REPLACE)
                        'remove any page left over from a previous request
                        If IO.File.Exists(strPathHTMLPage) Then
                            Try
                                IO.File.Delete(strPathHTMLPage)
                            Catch ex As Exception

                            End Try
                        End If
                    Else
                        strPathHTMLPage = ""
                    End If

                    bCheckSpider = False
                    iWindowHandle = Shell(System.Windows.Forms.Application.StartupPath & FILENAME_CNET_WININET_CMD & CStr(m_iMainWindowHandle) & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & CStr(e) & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & URLBase & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & URLNext & FILENAME_VB_SCRIPTS_WORKAROUND_PROXY & strProxy & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & IIf(useProxy, FORMAT_TRUE, "") & FILENAME_VB_SCRIPTS_WORKAROUND_HTML_PAGE & strPathHTMLPage & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & strURLPage & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & strEXEWindowName & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & IIf(bCheckSpider, FILENAME_TRAPPED_CHECKED, "") & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & m_szUserAgent1, AppWinStyle.MinimizedNoFocus, False)

                    If Not m_eventCacheRequestAddNew.WaitOne(70000) Then
                        'this is a work around to stop the 70 sec pause
                        KillProcess(iWindowHandle)
                    End If
                    URLCreated = m_rHtmlPageAddNew
                    HTTPStatus = m_eHTTPINET_STATUSAddNew
                Else
                    ' Requests in ordinary slots never ask the helper to save the page to disk.
                    iWindowHandle = Shell(System.Windows.Forms.Application.StartupPath & FILENAME_CNET_WININET_CMD & CStr(m_iMainWindowHandle) & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & CStr(e) & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & URLBase & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & URLNext & FILENAME_VB_SCRIPTS_WORKAROUND_PROXY & strProxy & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & IIf(useProxy, FORMAT_TRUE, "") & FILENAME_VB_SCRIPTS_WORKAROUND_NO_HTML_PAGE & strURLPage & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & strEXEWindowName & FILENAME_VB_SCRIPTS_WORKAROUND_TRAPPED_NOT_CHECKED & FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES & m_szUserAgent1, AppWinStyle.MinimizedNoFocus, False)

                    If Not m_eventCacheRequest(e).WaitOne(70000) Then
                        'this is a work around to stop the 70 sec pause
                        KillProcess(iWindowHandle)
                    End If
                    URLCreated = m_rHtmlPage(e)
                    HTTPStatus = m_eHTTPINET_STATUS(e)
                End If

                ' Every manual-proxy attempt gets a stats row, whatever its status, before the
                ' retry decision is made.
                If m_eProxyOption = EProxyOption.PS_MANUAL Then
                    'A PROXY was used
                    Me.AddNewProxyStatsRow(e, strURLPage, dtProxyUsed, HTTPStatus)

                    ' A 200 status ends the retries. Any other status tries again while the count
                    ' allows.
                    If HTTPStatus = HTTPINET_STATUS.STATUS_OK Then

                        Exit Do
                    Else
                        'attempt to re-get the webpage with another proxy
                        iProxyListCount -= 1
                    End If

                Else
                    'no proxy was used
                    Exit Do
                End If


            Loop While (iProxyListCount >= 0)


            'for other errors - cannot help this at this time.....
            Return ErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            ' An exception returns the same code as reaching the record limit, with the page and
            ' status cleared.
            URLCreated = String.Empty
            HTTPStatus = YelloCore.modGlobal.HTTPINET_STATUS.HTTP_STATUS_NONE
            'set the error of our own making that we could not get to somwewhere
            Return ErrorCode.EC_RECORDS_EXTRACTED_REACH_THRESHOLD
        End Try

    End Function

End Class

#End Region
