' Runs the scraping side of the main form. A worker thread takes keyword items from the database,
' fetches and parses a search listing page, then may check the business website for mobile
' friendliness and crawl up to five of its pages for contact details, before filling blanks with
' "N/A" and storing, displaying and logging the record. Proxy rotation chooses a new shared in-use
' proxy address under a lock and starts a monitor thread when no usable proxy is left. Starting
' the runner loads the unextracted keyword items and hands them to a background thread, creating
' its AutoResetEvent first.
Imports System.Text
Imports LanlezaCore
Imports LanlezaCore.modGlobal

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Member Variables"

    ''' <summary>
    ''' Lock taken around the display, log and count of each saved record, so output from several
    ''' worker threads does not interleave and m_iTotalRecords is incremented one thread at a time.
    ''' </summary>
    Dim m_oLockGetNextURL As Object
    Dim m_clsYTFreeDB As clsYTFreeDB
    Dim m_clsYFreeRunner As clsYTFreeRunner
    Dim m_threadYPFreeRunner As Threading.Thread
    ''' <summary>
    ''' Created at most once, the first time proxy replacement finds no proxy that is not offline;
    ''' later calls see it is set and start no second monitor.
    ''' </summary>
    Dim m_thrdMonitorProxy As Threading.Thread
    ''' <summary>
    ''' Created in InitAndStartYPFreeRunner before the runner thread starts, so the thread never
    ''' sees it unset.
    ''' </summary>
    Dim m_eventThreadYPFreeTxtRunnerProceed As Threading.AutoResetEvent
    ''' <summary>
    ''' Read by the worker only while it waits for a keyword item; when set, the worker ends instead
    ''' of polling again.
    ''' </summary>
    Dim m_bAppExitCalled As Boolean

#End Region

#Region "Private Member Methods"

    ''' <summary>
    ''' Sets m_szProxyInUseAddress to the next proxy to use and returns SUCCESS, or leaves it
    ''' unchanged and returns ALL_PROXY_SERVERS_ARE_RESERVED_INUSE_OR_OFFLINE when every listed
    ''' proxy is offline.
    ''' </summary>
    Private Function ReplaceProxyServerWithAvailable(ByVal iFatalErrorCode As Integer) As ErrorCode
        ' A Static local keeps its value between calls on the same form, so only the first call
        ' returns to the primary proxy without looking at the proxy list.
        Static bReplaceProxyWithPrimaryProxy As Boolean = True

        ' The whole choice is made under the lock so two workers cannot read and rewrite the
        ' in-use address at the same time.
        SyncLock m_oSyncLockProxyInUseAddress

            If bReplaceProxyWithPrimaryProxy Then
                ' we get here the first time we call this method..
                ' we want to try to use our primary proxy again.
                bReplaceProxyWithPrimaryProxy = False
                m_szProxyInUseAddress = m_szPrimaryProxyAddress
            Else

                Dim arrlistProxyList As ArrayList
                Dim arrProxyList() As clsProxyListItem
                Dim iReservedProxyCount As Integer = 0

                ' Snapshot of the dictionary values; ReDim to Count - 1 gives exactly Count slots,
                ' and an empty dictionary gives an empty array, so the loop below adds nothing.
                ReDim arrProxyList(m_dicProxyList.Count - 1)
                arrlistProxyList = New ArrayList
                iReservedProxyCount = 0
                m_dicProxyList.Values.CopyTo(arrProxyList, 0)
                Dim objProxyListItem As clsProxyListItem
                ' Reserved proxies stay candidates and are only counted; only offline proxies are
                ' dropped.
                For Each objProxyListItem In arrProxyList
                    If objProxyListItem.m_eProxyState <> EProxyStatus.enumProxyStateOffline Then
                        If objProxyListItem.m_eProxyState = EProxyStatus.enumProxyStateReserved Then
                            iReservedProxyCount += 1
                        End If
                        arrlistProxyList.Add(objProxyListItem)
                    End If
                Next

                ' With no candidates the in-use address is left as it is and the caller gets the
                ' error code.
                If arrlistProxyList.Count = 0 Then
                    If m_thrdMonitorProxy Is Nothing Then
                        m_thrdMonitorProxy = New Threading.Thread(AddressOf _ThreadProcMonitorProxy)
                        m_thrdMonitorProxy.IsBackground = True
                        m_thrdMonitorProxy.Start()
                    End If
                    Return ErrorCode.ALL_PROXY_SERVERS_ARE_RESERVED_INUSE_OR_OFFLINE
                Else
                    ' Ten or fewer candidates trigger the warning thread once per run; the flag is
                    ' set before the thread starts, so a later call does not start a second
                    ' warning.
                    If arrlistProxyList.Count <= 10 Then
                        If Not m_bLowProxyCountWarningShown Then
                            m_bLowProxyCountWarningShown = True
                            Dim thrdWarnLowProxyCount As New Threading.Thread(AddressOf _ThreadProc_YPFreeWarnLowProxyCount)
                            thrdWarnLowProxyCount.IsBackground = True
                            thrdWarnLowProxyCount.Start()
                        End If
                    End If

                    ' Codes -1 and -99 skip the best-proxy search below but still reach the
                    ' round-robin step after it.
                    If iFatalErrorCode = -1 Or iFatalErrorCode = -99 Then
                        ' -1 = error at user end
                        ' -99 = connection lost
                        ' Do not bother replacing proxy, should not be an issues with the proxies in this case.

                    ElseIf iReservedProxyCount >= 10 Then
                        ' The best-proxy search runs only with 10 or more reserved proxies, a
                        ' known expected count, and at most two records left; for example 50
                        ' expected and 48 extracted leaves 2 and qualifies, while 47 extracted
                        ' leaves 3 and does not.
                        If (modYPFree.m_YPFree_db.m_iRecordsExpected > 0 And modYPFree.m_YPFree_db.m_iRecordsExtractedUnique >= 0) Then
                            Dim iRecordsLeft As Integer = modYPFree.m_YPFree_db.m_iRecordsExpected - modYPFree.m_YPFree_db.m_iRecordsExtractedUnique
                            If iRecordsLeft <= 2 Then
                                ' only replace proxy if down to final search cycle..

                                Dim bFoundProxyInUse As Boolean = False
                                Dim objProxyListItem_ProxyInUse As clsProxyListItem = Nothing
                                Dim iIndex As Integer
                                Dim iNextIndex As Integer
                                Dim dblBestProxySuccessSum As Double
                                Dim bFoundBetterProxy As Boolean

                                bFoundBetterProxy = False
                                ' Threshold for a "better" proxy: a candidate qualifies when its
                                ' SuccessRate is at least this value.
                                dblBestProxySuccessSum = FindBestProxySuccessRate(arrlistProxyList)

                                For iIndex = 0 To arrlistProxyList.Count - 1
                                    objProxyListItem_ProxyInUse = arrlistProxyList(iIndex)
                                    If objProxyListItem_ProxyInUse.m_szProxy = m_szProxyInUseAddress Then
                                        bFoundProxyInUse = True
                                        Exit For
                                    End If
                                Next

                                If bFoundProxyInUse = True Then
                                    bFoundBetterProxy = False
                                    ' Searches from the candidate after the one in use to the end
                                    ' of the list, stopping at the first that reaches the
                                    ' threshold.
                                    For iNextIndex = iIndex + 1 To arrlistProxyList.Count - 1
                                        objProxyListItem_ProxyInUse = arrlistProxyList(iNextIndex)
                                        If objProxyListItem_ProxyInUse.SuccessRate >= dblBestProxySuccessSum Then
                                            bFoundBetterProxy = True
                                            Exit For
                                        End If
                                    Next

                                    If bFoundBetterProxy = False Then
                                        ' If none is found after the current index, the search
                                        ' wraps to the start of the list and runs up to the
                                        ' current index.
                                        For iIndex = 0 To iIndex
                                            objProxyListItem_ProxyInUse = arrlistProxyList(iIndex)
                                            If objProxyListItem_ProxyInUse.SuccessRate >= dblBestProxySuccessSum Then
                                                bFoundBetterProxy = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    ' A qualifying proxy is used at once; otherwise control falls
                                    ' through to the round-robin step.
                                    If bFoundBetterProxy = True Then
                                        m_szProxyInUseAddress = objProxyListItem_ProxyInUse.m_szProxy
                                        GoTo NormalReturn
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Round-robin: takes the candidate after the one in use and wraps to index 0
                    ' after the last; with candidates A, B, C and C in use, A is chosen, and with
                    ' a single candidate the same proxy is kept.
                    Dim bFoundProxyInUse2 As Boolean = False
                    Dim intIndex2 As Integer
                    Dim objProxyListItem_ProxyInUse2 As clsProxyListItem
                    For intIndex2 = 0 To arrlistProxyList.Count - 1
                        objProxyListItem_ProxyInUse2 = arrlistProxyList(intIndex2)
                        If objProxyListItem_ProxyInUse2.m_szProxy = m_szProxyInUseAddress Then
                            bFoundProxyInUse2 = True

                            If intIndex2 < arrlistProxyList.Count - 1 Then
                                objProxyListItem_ProxyInUse2 = arrlistProxyList(intIndex2 + 1)
                                m_szProxyInUseAddress = objProxyListItem_ProxyInUse2.m_szProxy
                                GoTo NormalReturn
                            Else
                                objProxyListItem_ProxyInUse2 = arrlistProxyList(0)
                                m_szProxyInUseAddress = objProxyListItem_ProxyInUse2.m_szProxy
                                GoTo NormalReturn
                            End If
                        End If
                    Next

                    ' When the proxy in use is not among the candidates, for example because it
                    ' went offline, a candidate is picked at a random index between 0 and Count -
                    ' 1.
                    If Not bFoundProxyInUse2 Then
                        objProxyListItem_ProxyInUse2 = arrlistProxyList(GenerateRandomNumber(0, arrlistProxyList.Count - 1))
                        m_szProxyInUseAddress = objProxyListItem_ProxyInUse2.m_szProxy
                    End If

                End If

            End If
' Every successful path reaches this label inside the SyncLock; returning from inside it releases
' the lock.
NormalReturn:
            Return ErrorCode.SUCCESS
        End SyncLock

    End Function

    ''' <summary>
    ''' Looks for a top-level window owned by the process PID and terminates that process only if
    ''' such a window exists, so a process with no top-level window is left running.
    ''' </summary>
    Private Sub KillProcess(ByVal PID As Integer)
        Const GW_HWNDNEXT As Integer = 2
        Const PROCESS_TERMINATE As Integer = &H1
        Const SYNCHRONIZE As Integer = &H100000

        Dim hProc As Integer
        Dim hWnd As Integer
        Dim strClass As String
        Dim strCaption As String
        Dim blnFound As Boolean
        Dim p As Integer

        blnFound = False

        strClass = vbNullString
        strCaption = vbNullString

        ' With null class and caption FindWindow returns the first top-level window, and the loop
        ' then walks the rest.
        hWnd = FindWindow(strClass, strCaption)

        Do Until hWnd = 0
            blnFound = False
            ' top-level windows only

            If GetParent(hWnd) = 0 Then
                ' p receives the id of the process that owns the window.
                GetWindowThreadProcessId(hWnd, p)

                If p = PID Then
                    blnFound = True
                    Exit Do
                End If
            End If

            ' GW_HWNDNEXT moves to the next window in z-order; the loop ends when it returns 0.
            hWnd = GetWindow(hWnd, GW_HWNDNEXT)
        Loop

        If blnFound = True Then
            ' Opens the process with terminate and synchronize rights, then ends it with exit code
            ' 0 and closes the handle.
            hProc = OpenProcess(SYNCHRONIZE Or PROCESS_TERMINATE, 0, PID)

            TerminateProcess(hProc, 0)
            CloseHandle(hProc)
        End If
    End Sub

    ''' <summary>
    ''' Worker loop for one thread, driven by GoTo labels; oParse is the worker index, and the start
    ''' delay of 2000 ms times (index + 1) staggers workers, so index 0 waits 2 s and index 2 waits
    ''' 6 s. The thread leaves only through _Exit.
    ''' </summary>
    Private Sub _ThreadProcYPFreeWebsiteRunner(ByVal oParse As Object)
        Threading.Thread.Sleep(2000 * (oParse + 1))

        Const TIME_BETWEEN_REQUESTS_IN_MS As Integer = 2000

        ' One item object is reused for every keyword and cleared at the top of each pass.
        Dim objKeywordItem As New clsKeywordItem

        ' main worker loop
        Dim http As New clsHTTP
        ' Passed to every GetPage call this thread makes and never reset in this loop.
        Dim szCookies As String = String.Empty
        Dim szFullPageHTML As String = String.Empty
        Dim szErrMsg As String = String.Empty
        Dim szOutputID As String = String.Empty
        Dim szOutputDate As String = String.Empty
        Dim szOutputKeyword As String = String.Empty
        Dim szOutputLocation As String = String.Empty
        ' Set once the alternate fetch has succeeded for the current site, so its remaining links
        ' go through RequestHTMLPage; cleared for each new item.
        Dim bUseAltFetch As Boolean = False
        Dim iTempRecordCount As Integer = 0
        Dim bMainDetailsExtracted As Boolean = False
        Dim szMobilePageHTML As String = String.Empty
        Dim objHTTPINETStatusCode As HTTPINET_STATUS
        Dim szCrawledPage As String
        Dim szFinalURL As String

        ' Skips the sleep on the first pass.
        GoTo _Loop_Main
_Sleep:
        Threading.Thread.Sleep(TIME_BETWEEN_REQUESTS_IN_MS)
_Loop_Main:

        ' While paused, the thread sleeps 2 s and checks again without taking a keyword item.
        If m_eAppState = EAppState.ePAUSED Then
            GoTo _Sleep
        End If

        'begin: clear task variables

        szFullPageHTML = String.Empty
        ' Per-item state is reset so nothing from the previous keyword leaks into the next.
        szMobilePageHTML = String.Empty
        szErrMsg = String.Empty

        objHTTPINETStatusCode = HTTPINET_STATUS.HTTP_STATUS_NONE
        bUseAltFetch = False
        bMainDetailsExtracted = False
        objKeywordItem.Clear()

        'end: clear task variables

        If m_iOptionRecordsToExtractMax >= 1 Then
            ' Record cap: the thread ends once the stored count reaches the maximum; a maximum
            ' below 1 means no cap, and a failed count query lets the thread carry on.
            If m_clsYTFreeDB.GetTempOutputRecordCount(False, iTempRecordCount) = ErrorCode.SUCCESS Then
                If iTempRecordCount >= m_iOptionRecordsToExtractMax Then
                    GoTo _Exit
                End If
            End If
        End If

        ' Only these two results wait 6 s and poll again. Any other result, a failure code
        ' included, goes on with objKeywordItem as filled.
        Select Case m_clsYTFreeDB.GetNextKeywordItem(objKeywordItem)
            ' The exit flag is checked only here, so a thread busy crawling a site finishes that
            ' item first.
            Case ErrorCode.KEYWORDS_SCRAPE_COMPLETE, ErrorCode.KEYWORDS_NEXTITEM_ALREADY_IN_PROCESSING
                If m_bAppExitCalled Then
                    GoTo _Exit
                End If
                Threading.Thread.Sleep(6000)
                GoTo _Loop_Main
        End Select

        ' SpinText runs on the item before any fetch and again after the record is stored.
        modYPFree.SpinText(objKeywordItem)

        ' An item with empty or "N/A" keywords skips all fetching; empty ones are then not saved
        ' either, while "N/A" ones are saved with whatever the item holds.
        If objKeywordItem.Keywords <> String.Empty AndAlso objKeywordItem.Keywords <> "N/A" Then
            szCrawledPage = objKeywordItem.Keywords

            ' Only reports the missing proxies; the fetch is still attempted.
            If GetActiveProxyCount() = 0 Then
                DoStatusText("No active proxies available")
            End If

            ' In index-only mode the thread ends unless generic extraction is on; in that case the
            ' search fetch is skipped, treated as OK, and empty HTML is parsed.
            If m_bOptionExtractIndexPageOnly Then
                If Not m_bOptionWebsiteGenericExtract Then
                    GoTo _Exit
                End If
                objHTTPINETStatusCode = HTTPINET_STATUS.STATUS_OK
            Else
                DoStatusText(szCrawledPage)

                ' extract search listing page
                RequestHTMLPage(CInt(oParse), szCrawledPage, _
                            modYPFree.m_YPFree_Search.GetSearchSequence(), _
                            szFullPageHTML, _
                            objHTTPINETStatusCode, False, False)
            End If

            ' Any status other than OK for the search page goes to the retry and logging block.
            If objHTTPINETStatusCode <> HTTPINET_STATUS.STATUS_OK Then
                GoTo _Search_Failed
            End If

            modYPFree.m_YPFree_Search.ParseSearchPage(True, szFullPageHTML, objKeywordItem)

_Website_Check:
            ' Without a website the record is saved with the listing data only.
            If objKeywordItem.WebsiteURL = String.Empty OrElse objKeywordItem.WebsiteURL = "N/A" Then
                GoTo _Save_Record
            End If

            ' The mobile check fetches the site once more; the URL GetPage reports back becomes
            ' MobileURL only when the page is judged mobile friendly.
            If m_bLeadsDetectMobileFriendly Then
                szFinalURL = String.Empty
                http.GetPage(objKeywordItem.WebsiteURL, szMobilePageHTML, objHTTPINETStatusCode, False, szCookies, Encoding.UTF8, True, -1, True, szFinalURL, String.Empty)
                objKeywordItem.IsMobileFriendly = IsMobileWebpage(szMobilePageHTML)
                If objKeywordItem.IsMobileFriendly Then
                    objKeywordItem.MobileURL = szFinalURL
                Else
                    objKeywordItem.MobileURL = "N/A"
                End If
            End If

            ' The site itself is crawled only when generic extraction is on.
            If Not m_bOptionWebsiteGenericExtract Then
                GoTo _Save_Record
            End If

            szCrawledPage = objKeywordItem.WebsiteURL
            objKeywordItem.BaseURL = GetBaseURL(szCrawledPage)
            szFullPageHTML = String.Empty
            DoStatusText(szCrawledPage)
            ' The status of this fetch decides the first pass through _Process_Pages.
            http.GetPage(objKeywordItem.WebsiteURL, szFullPageHTML, objHTTPINETStatusCode, False, szCookies, Encoding.UTF8, True, -1, False, String.Empty, String.Empty)
            GoTo _Process_Pages

_Search_Failed:
            ' Only a timeout gets one retry of the search page; success resumes at the website
            ' check, while a second failure is logged, the item is passed to ResetNextKeywordItem
            ' and nothing is saved. Any other failure is logged and the item is saved as it is.
            If objHTTPINETStatusCode = HTTPINET_STATUS.REQUEST_TIMEOUT Then
                szErrMsg = "STATUS CODE from HTTP GET Failed: " & objHTTPINETStatusCode.ToString
                szErrMsg &= vbCrLf & "Search URL: " & szCrawledPage
                szErrMsg &= vbCrLf & "Retrying.."
                DebugMsg(CInt(oParse), Application.StartupPath & "\Logs\Debug_" & Now.ToString("yyyyMMdd'.log'"), modYPFree.m_YPFree_db.m_szName & " - Crawler.vb - sub _ThreadProcYPFreeRunner", szErrMsg)
                DoDisplayMain(0, szErrMsg, Color.Black, False, True)

                RequestHTMLPage(CInt(oParse), szCrawledPage, _
                        modYPFree.m_YPFree_Search.GetSearchSequence(), _
                        szFullPageHTML, _
                        objHTTPINETStatusCode, False, False)

                If objHTTPINETStatusCode = HTTPINET_STATUS.STATUS_OK Then
                    modYPFree.m_YPFree_Search.ParseSearchPage(True, szFullPageHTML, objKeywordItem)
                    GoTo _Website_Check
                End If
                szErrMsg = "STATUS CODE from HTTP GET Failed: " & objHTTPINETStatusCode.ToString
                szErrMsg &= vbCrLf & "Search URL: " & szCrawledPage

                DebugMsg(CInt(oParse), Application.StartupPath & "\Logs\Debug_" & Now.ToString("yyyyMMdd'.log'"), modYPFree.m_YPFree_db.m_szName & " - Crawler.vb - sub _ThreadProcYPFreeRunner", szErrMsg)
                DoDisplayMain(0, szErrMsg, Color.Black, False, True)

                m_clsYTFreeDB.ResetNextKeywordItem(objKeywordItem)

                GoTo _Next_Item
            End If
            szErrMsg = "STATUS CODE from HTTP GET Failed: " & objHTTPINETStatusCode.ToString
            szErrMsg &= vbCrLf & "Search URL: " & szCrawledPage

            DebugMsg(CInt(oParse), Application.StartupPath & "\Logs\Debug_" & Now.ToString("yyyyMMdd'.log'"), modYPFree.m_YPFree_db.m_szName & " - Crawler.vb - sub _ThreadProcYPFreeRunner", szErrMsg)
            DoDisplayMain(0, szErrMsg, Color.Black, False, True)
            GoTo _Save_Record

_Process_Pages:
            ' The record cap is checked again before each page of the site crawl, so a worker can
            ' stop in the middle of a site.
            If m_iOptionRecordsToExtractMax >= 1 Then
                If m_clsYTFreeDB.GetTempOutputRecordCount(False, iTempRecordCount) = ErrorCode.SUCCESS Then
                    If iTempRecordCount >= m_iOptionRecordsToExtractMax Then
                        GoTo _Exit
                    End If
                End If
            End If
            GoTo _Process_Pages_Check_Paused

_Process_Pages_Sleep:
            Threading.Thread.Sleep(TIME_BETWEEN_REQUESTS_IN_MS)
_Process_Pages_Check_Paused:
            ' Pausing also holds the crawl between pages.
            If m_eAppState = EAppState.ePAUSED Then
                GoTo _Process_Pages_Sleep
            End If

            If objHTTPINETStatusCode = HTTPINET_STATUS.STATUS_OK Then
                ' Each successfully fetched URL is recorded once; this count limits the crawl
                ' below.
                If Not objKeywordItem.PagesVisited.Contains(szCrawledPage) Then
                    objKeywordItem.PagesVisited.Add(szCrawledPage)
                End If

                szFullPageHTML = PreprocessHtmlPage(szFullPageHTML)

                ' A body starting with "%pdf" counts as visited but nothing is extracted from it.
                If szFullPageHTML.Length >= 4 AndAlso szFullPageHTML.Substring(0, 4).ToLower = "%pdf" Then
                ElseIf szFullPageHTML <> String.Empty Then
                    ' The contact link is looked for until one is set, and at most one link is
                    ' queued per page; it runs before HTML decoding so the raw href attributes are
                    ' searched.
                    If objKeywordItem.ContactPageLink = String.Empty Then
                        FindContactPageLink(objKeywordItem, szFullPageHTML)
                    End If

                    szFullPageHTML = System.Web.HttpUtility.HtmlDecode(szFullPageHTML)
                    FixHtmlChar(szFullPageHTML)

                    ' Business name, description and address come from the first non-empty,
                    ' non-PDF page only.
                    If Not bMainDetailsExtracted Then
                        bMainDetailsExtracted = True
                        objKeywordItem.ExtractBusinessName(szCrawledPage, szFullPageHTML)
                        objKeywordItem.ExtractDescription(szCrawledPage, szFullPageHTML)
                        objKeywordItem.ExtractAddress(szCrawledPage, szFullPageHTML)
                    End If

                    ' The single Email and WebsitePhone fields take the first page that yields
                    ' them, while the list extractors run on every page.
                    If objKeywordItem.Email = String.Empty Then
                        objKeywordItem.ExtractEmail(szCrawledPage, szFullPageHTML)
                    End If

                    If objKeywordItem.WebsitePhone = String.Empty Then
                        objKeywordItem.ExtractWebsitePhone(szCrawledPage, szFullPageHTML)
                    End If

                    objKeywordItem.ExtractEmails(szCrawledPage, szFullPageHTML, True)
                    objKeywordItem.ExtractPhones(szCrawledPage, szFullPageHTML, True)
                    objKeywordItem.ExtractSocialLink(szFullPageHTML, "facebook.com")
                    objKeywordItem.ExtractSocialLink(szFullPageHTML, "twitter.com")
                End If

                ' Crawl limit: after five successful pages the item is saved, even if links
                ' remain.
                If objKeywordItem.PagesVisited.Count >= 5 Then
                    GoTo _Save_Record
                End If

                ' Queued links are taken first in, first out; each fetch loops back to
                ' _Process_Pages.
                If objKeywordItem.LinksToVisit.Count > 0 Then
                    objHTTPINETStatusCode = HTTPINET_STATUS.HTTP_STATUS_NONE
                    szCrawledPage = CStr(objKeywordItem.LinksToVisit(0))
                    objKeywordItem.LinksToVisit.RemoveAt(0)
                    szFullPageHTML = String.Empty
                    DoStatusText(szCrawledPage)

                    ' Once the alternate fetch has worked for this site, the remaining links use
                    ' it too.
                    If bUseAltFetch Then
                        RequestHTMLPage(CInt(oParse), szCrawledPage, String.Empty, szFullPageHTML, objHTTPINETStatusCode, False, True)
                        GoTo _Process_Pages
                    End If

                    http.GetPage(szCrawledPage, szFullPageHTML, objHTTPINETStatusCode, False, szCookies, Encoding.UTF8, True, -1, False, String.Empty, String.Empty)
                    GoTo _Process_Pages
                End If

                GoTo _Save_Record
            End If

            ' Only 401, timeout and 500 get one retry through RequestHTMLPage; any other failure
            ' saves what has been gathered so far.
            If Not (objHTTPINETStatusCode = HTTPINET_STATUS.UNAUTHORIZED Or objHTTPINETStatusCode = HTTPINET_STATUS.REQUEST_TIMEOUT Or objHTTPINETStatusCode = HTTPINET_STATUS.INTERNAL_SERVER_ERROR) Then
                GoTo _Save_Record
            End If

            objHTTPINETStatusCode = HTTPINET_STATUS.HTTP_STATUS_NONE
            szFullPageHTML = String.Empty
            RequestHTMLPage(CInt(oParse), szCrawledPage, String.Empty, szFullPageHTML, objHTTPINETStatusCode, False, True)
            If objHTTPINETStatusCode <> HTTPINET_STATUS.STATUS_OK Then
                GoTo _Save_Record
            End If
            ' A successful retry switches the rest of this site's links to the alternate fetch.
            bUseAltFetch = True
            GoTo _Process_Pages
        End If

_Save_Record:
        ' Only items with keywords are stored; every blank field becomes "N/A" so each stored
        ' field has a value.
        If objKeywordItem.Keywords <> String.Empty Then
            With objKeywordItem
                If .WebsiteURL = "N/A" Or .WebsiteURL = String.Empty Then .WebsiteURL = "N/A"
                If .BusinessName = String.Empty Then .BusinessName = "N/A"
                If .Category = String.Empty Then .Category = "N/A"
                If .Address = String.Empty Then .Address = "N/A"
                If .PhoneNumber = String.Empty Then .PhoneNumber = "N/A"
                If .Suburb = String.Empty Then .Suburb = "N/A"
                If .State = String.Empty Then .State = "N/A"
                If .PostCode = String.Empty Then .PostCode = "N/A"
                If .Country = String.Empty Then .Country = "N/A"
                If .FaxNumber = String.Empty Then .FaxNumber = "N/A"
                If .Description = String.Empty Then .Description = "N/A"
                If .ContactName = String.Empty Then .ContactName = "N/A"
                If .Latitude = String.Empty Then .Latitude = "N/A"
                If .Longitude = String.Empty Then .Longitude = "N/A"
                If .FacebookURL = String.Empty Then .FacebookURL = "N/A"
                If .TwitterURL = String.Empty Then .TwitterURL = "N/A"
                If .LinkedInURL = String.Empty Then .LinkedInURL = "N/A"
                If .MobileURL = String.Empty Then .MobileURL = "N/A"
                If .SearchKeyword = String.Empty Then .SearchKeyword = "N/A"
                If .SearchLocation = String.Empty Then .SearchLocation = "N/A"
                If .Rating = String.Empty Then .Rating = "N/A"
                If .Email = String.Empty Then .Email = "N/A"
                If .Email2 = String.Empty Then .Email2 = "N/A"
                If .Email3 = String.Empty Then .Email3 = "N/A"
                If .Phone2 = String.Empty Then .Phone2 = "N/A"
                If .Phone3 = String.Empty Then .Phone3 = "N/A"
                If .ContactPageURL = String.Empty Then .ContactPageURL = "N/A"
                If .WebsitePhone = String.Empty Then .WebsitePhone = "N/A"
                If .Notes = String.Empty Then .Notes = "N/A"
            End With

            modYPFree.FinalizeKeywordItem(objKeywordItem)

            ' A record that could not be stored is not displayed, logged or counted.
            If m_clsYTFreeDB.InsertOutputRecord(objKeywordItem, szOutputID, szOutputDate, szOutputKeyword, szOutputLocation) <> ErrorCode.SUCCESS Then
                GoTo _Next_Item
            End If

            modYPFree.SpinText(objKeywordItem)

            ' Display, log and total count happen under one shared lock so several workers neither
            ' interleave output nor lose increments.
            SyncLock m_oLockGetNextURL
                szErrMsg = modYPFree.m_YPFree_Search.FormatRecordForDisplay(objKeywordItem, szOutputID, szOutputDate, szOutputKeyword, szOutputLocation)
                DoDisplayMain(0, szErrMsg, Color.Black, False, True)
                DoDisplayOutputRecord(objKeywordItem, szOutputID, szOutputDate, szOutputKeyword, szOutputLocation)
                szErrMsg = modYPFree.m_YPFree_Search.FormatRecordForLog(objKeywordItem, szOutputID, szOutputDate, szOutputKeyword, szOutputLocation)
                DebugMsg(CInt(oParse), Application.StartupPath & "\Logs\Debug_" & Now.ToString("yyyyMMdd'.log'"), modYPFree.m_YPFree_db.m_szName & " - Crawler.vb - sub _ThreadProcYPFreeRunner", szErrMsg)
                m_iTotalRecords += 1
            End SyncLock

            ' Set after each stored record.
            DoSetKeywordsScrapeState(EKeywordsScrapeState.enumKeywordsScrapeStateRunning)
        End If

_Next_Item:
        ' Without proxies each item is followed by a pause of 3 to 6 whole seconds, as a random
        ' number times 1000 ms.
        If m_eProxyOption = EProxyOption.enumProxyNoProxy Then
            Threading.Thread.Sleep(GenerateRandomNumber(3, 6) * 1000)
        End If

        GoTo _Loop_Main

_Exit:
    End Sub

    Private Function FindContactPageLink(ByRef objKeywordItem As clsKeywordItem, ByVal szHTML As String) As ErrorCode
        Dim arrLinks As ArrayList
        Dim iEnd As Integer
        Dim iStart As Integer = 0

        iEnd = 0
        arrLinks = New ArrayList

        Try
            Dim szLink As String

            Do
                ' Matching is case-insensitive through a lowered copy, while the text is cut from
                ' the original string.
                iStart = szHTML.ToLower.IndexOf("<a ", iStart)
                If iStart >= 0 Then
                    iEnd = szHTML.ToLower.IndexOf("</a>", iStart)
                    szLink = szHTML.Substring(iStart, iEnd - iStart)
                    arrLinks.Add(szLink)
                    ' The next search resumes at the closing tag, so nested or adjacent anchors
                    ' are read one after another.
                    iStart = iEnd
                End If
            Loop While iStart >= 0

            For Each szLink In arrLinks
                Dim szLinkLower As String = szLink.ToLower
                iStart = szLinkLower.IndexOf("contact")
                If iStart > 0 Then
                    iStart = szLinkLower.IndexOf("href", iStart)
                    If iStart > 0 Then
                        iStart = szLinkLower.IndexOf("=", iStart)
                        ' Only double-quoted href values are read.
                        iStart = szLinkLower.IndexOf("""", iStart)
                        iStart += 1
                        iEnd = szLinkLower.IndexOf("""", iStart)

                        Dim szURL As String = szLink.Substring(iStart, iEnd - iStart).Trim

                        ' An absolute URL is kept only when it starts with BaseURL and is then
                        ' added as it is, skipping the join below.
                        If szURL.ToLower.StartsWith("http") Then
                            If szURL.StartsWith(objKeywordItem.BaseURL) Then
                                GoTo _Add_Link
                            End If
                            Return ErrorCode.FAILURE
                        End If

                        If szURL.ToLower.StartsWith("/") Then
                            szURL = objKeywordItem.BaseURL & szURL
                        Else
                            szURL = objKeywordItem.BaseURL & "/" & szURL
                        End If

_Add_Link:
                        ' A URL already found is skipped so the same contact page is not queued
                        ' twice for one item.
                        If Not objKeywordItem.LinksFound.Contains(szURL) Then
                            objKeywordItem.ContactPageLink = szLink.Substring(iStart, iEnd - iStart).Trim
                            If Not objKeywordItem.ContactPageLink.ToLower.StartsWith("http") AndAlso Not objKeywordItem.ContactPageLink.ToLower.StartsWith("/") Then
                                objKeywordItem.ContactPageLink = "/" & objKeywordItem.ContactPageLink
                            End If
                            objKeywordItem.LinksFound.Add(szURL)
                            objKeywordItem.LinksToVisit.Add(szURL)
                            Return ErrorCode.SUCCESS
                        End If
                    End If
                End If
            Next

            Return ErrorCode.FAILURE
        Catch ex As Exception
            Return ErrorCode.FAILURE
        End Try
    End Function

    ''' <summary>
    ''' A failed load is ignored, so the thread still starts with whatever the list holds, possibly
    ''' nothing.
    ''' </summary>
    Private Sub InitAndStartYPFreeRunner()
        Dim arrListKeywordItems As ArrayList

        arrListKeywordItems = New ArrayList

        If m_clsYFreeRunner.LoadAllKeywordItemsNotExtracted(arrListKeywordItems) <> ErrorCode.SUCCESS Then
            ' do NOT show dialog box, user can manually load keywords and then restart..
        End If

        ' The event is created before the thread starts so the thread can wait on it from its
        ' first step.
        m_eventThreadYPFreeTxtRunnerProceed = New Threading.AutoResetEvent(False)

        m_threadYPFreeRunner = New Threading.Thread(AddressOf _ThreadProcYPFreeRunner)
        m_threadYPFreeRunner.IsBackground = True
        m_threadYPFreeRunner.Start(arrListKeywordItems)
    End Sub

#End Region

End Class
