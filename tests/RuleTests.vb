''' <summary>The rules that the jobs rest on: the archive server's addresses, the contact link and the proxy rotation.</summary>
<TestFixture, NonParallelizable>
Public Class RuleTests

    <Test>
    Public Sub UrlHelper_TakesNameAndPageFromTheArchiveAddress()
        Assert.That(LanlezaCore.UrlHelper.GetArchiveSiteName("http://127.0.0.1:8081/yelloes/view/Acme%20Shops/7"), [Is].EqualTo("Acme Shops"))
        Assert.That(LanlezaCore.UrlHelper.GetArchiveSitePattern("http://127.0.0.1:8081/yelloes/view/Acme/7?x=1"), [Is].EqualTo("7"))
        Assert.That(LanlezaCore.UrlHelper.GetArchiveSitePattern("http://127.0.0.1:8081/yelloes/view/Acme"), [Is].EqualTo("1"))
        Assert.That(LanlezaCore.UrlHelper.GetArchiveSiteName("http://127.0.0.1:8081/other"), Does.StartWith("Not Available"))
        Assert.That(LanlezaCore.UrlHelper.GetArchiveServerCfgFile(), [Is].EqualTo("http://127.0.0.1:8081"))
    End Sub

    <Test>
    Public Sub UrlHelper_CountsTheMatchesOfAPage()
        Dim iCount As Integer = -1
        LanlezaCore.UrlHelper.GetArchivePageCounter("<p>yelloes-archive: 42 matches</p>", iCount)
        Assert.That(iCount, [Is].EqualTo(42))
        LanlezaCore.UrlHelper.GetArchivePageCounter("<p>nothing here</p>", iCount)
        Assert.That(iCount, [Is].EqualTo(0))
    End Sub

    Private Shared Function FindContact(ByVal oItem As clsKeywordItem, ByVal szHtml As String) As LanlezaCore.modGlobal.ErrorCode
        Return CType(CallPrivate(New frmMain, "FindContactPageLink", oItem, szHtml), LanlezaCore.modGlobal.ErrorCode)
    End Function

    <Test>
    Public Sub FindContactPageLink_QueuesSameSiteLinksOnceAndRefusesOtherSites()
        Dim oItem As New clsKeywordItem With {.BaseURL = "http://shop.test"}
        Assert.That(FindContact(oItem, "<a class=""contact"" href=""about/contact.htm"">Contact</a>"), [Is].EqualTo(LanlezaCore.modGlobal.ErrorCode.SUCCESS))
        Assert.That(oItem.LinksToVisit.ToArray(), [Is].EqualTo(New Object() {"http://shop.test/about/contact.htm"}))
        Assert.That(oItem.ContactPageLink, [Is].EqualTo("/about/contact.htm"))
        Assert.That(FindContact(oItem, "<a class=""contact"" href=""about/contact.htm"">Contact</a>"), [Is].EqualTo(LanlezaCore.modGlobal.ErrorCode.FAILURE))
        Dim oOther As New clsKeywordItem With {.BaseURL = "http://shop.test"}
        Assert.That(FindContact(oOther, "<a class=""contact"" href=""http://elsewhere.test/contact"">Contact</a><a class=""contact"" href=""/c"">C</a>"), [Is].EqualTo(LanlezaCore.modGlobal.ErrorCode.FAILURE))
        Assert.That(oOther.LinksToVisit.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub KeywordItem_LeavesOutFilteredEmails()
        m_alFilterEmails.Clear()
        m_alFilterEmails.Add("noreply@shop.test")
        Dim oItem As New clsKeywordItem
        oItem.ExtractEmail("", "write noreply@shop.test or sales@shop.test or ops@shop.test")
        oItem.ExtractEmails("", "write noreply@shop.test or sales@shop.test or ops@shop.test", True)
        m_alFilterEmails.Clear()
        Assert.That(New String() {oItem.Email, oItem.Email2, oItem.Email3}, [Is].EqualTo(New String() {"sales@shop.test", "ops@shop.test", ""}))
    End Sub

    Private Shared Function Rotate(ByVal f As frmMain, ByVal iCode As Integer) As LanlezaCore.modGlobal.ErrorCode
        Return CType(CallPrivate(f, "ReplaceProxyServerWithAvailable", iCode), LanlezaCore.modGlobal.ErrorCode)
    End Function

    <Test>
    Public Sub ProxyRotation_PrimaryFirstThenNextWrappingAndNoneWhenAllOffline()
        m_dicProxyList.Clear()
        For Each szProxy As String In New String() {"127.0.0.1:80", "127.0.0.2:80", "127.0.0.3:80"}
            m_dicProxyList.Add(szProxy, New clsProxyListItem(szProxy))
        Next
        m_szPrimaryProxyAddress = "127.0.0.2:80"
        m_bLowProxyCountWarningShown = True
        Dim f As New frmMain
        Assert.That(Rotate(f, 0), [Is].EqualTo(LanlezaCore.modGlobal.ErrorCode.SUCCESS))
        Assert.That(m_szProxyInUseAddress, [Is].EqualTo("127.0.0.2:80"))
        Rotate(f, 0)
        Assert.That(m_szProxyInUseAddress, [Is].EqualTo("127.0.0.3:80"))
        Rotate(f, 0)
        Assert.That(m_szProxyInUseAddress, [Is].EqualTo("127.0.0.1:80"))
        m_dicProxyList("127.0.0.1:80").m_eProxyState = EProxyStatus.enumProxyStateOffline
        Rotate(f, 0)
        Assert.That(m_szProxyInUseAddress, [Is].AnyOf("127.0.0.2:80", "127.0.0.3:80"))
        For Each oItem As clsProxyListItem In m_dicProxyList.Values
            oItem.m_eProxyState = EProxyStatus.enumProxyStateOffline
        Next
        Assert.That(Rotate(f, 0), [Is].EqualTo(LanlezaCore.modGlobal.ErrorCode.ALL_PROXY_SERVERS_ARE_RESERVED_INUSE_OR_OFFLINE))
        m_dicProxyList.Clear()
        m_szProxyInUseAddress = String.Empty
    End Sub

    ''' <summary>A main window whose proxy list is the one proxy given, as Settings and LoadProxyList make it.</summary>
    Private Shared Function WindowWithOneProxy(ByVal szProxy As String) As frmMain
        Dim f As frmMain = LoadedMainWindow()
        m_eProxyOption = EProxyOption.List
        m_dicProxyList.Clear()
        m_dicProxyList.Add(szProxy, New clsProxyListItem(szProxy))
        m_szPrimaryProxyAddress = szProxy
        Return f
    End Function

    <Test>
    Public Sub RequestHTMLPage_WithAProxyListAddsAStatsRowForTheProxyAndASite404KeepsItOnline()
        Using oSite As New LocalSite
            oSite.Add("/page", "<p>through the proxy</p>")
            Dim szProxy As String = oSite.Root.Replace("http://", "")
            Using f As frmMain = WindowWithOneProxy(szProxy)
                Dim aMissing() As Object = {0, oSite.Root & "/missing", "", "", HTTPINET_STATUS.HTTP_STATUS_NONE, False, False}
                Dim aArgs() As Object = {0, oSite.Root & "/page", "", "", HTTPINET_STATUS.HTTP_STATUS_NONE, False, False}
                CallPrivate(f, "RequestHTMLPage", aMissing)
                CallPrivate(f, "RequestHTMLPage", aArgs)
                WaitFor(Function() f.dgvProxyList.Rows.Count > 2, 5)
                m_eProxyOption = EProxyOption.None
                m_dicProxyList.Clear()
                Assert.That(aMissing(4), [Is].EqualTo(HTTPINET_STATUS.NOT_FOUND))
                Assert.That(aArgs(4), [Is].EqualTo(HTTPINET_STATUS.STATUS_OK))
                Assert.That(CStr(aArgs(3)), Does.Contain("through the proxy"))
                Assert.That(f.dgvProxyList.Rows.Count, [Is].EqualTo(3))
                For i As Integer = 0 To 2
                    Assert.That(f.dgvProxyList.Rows(i).Cells("colProxy").Value, [Is].EqualTo(szProxy))
                    Assert.That(f.dgvProxyList.Rows(i).Cells("colSuccessCount").Value, [Is].EqualTo(i + 1))
                    Assert.That(f.dgvProxyList.Rows(i).Cells("colProxyStatus").Value, [Is].EqualTo(EProxyStatus.enumProxyStateOnline.ToString))
                Next
            End Using
        End Using
    End Sub

    <Test>
    Public Sub RequestHTMLPage_AProxyWhosePortIsNoNumberIsAnsweredWithNoStatusAndTakenOffline()
        Using oSite As New LocalSite
            oSite.Add("/page", "<p>through the proxy</p>")
            Using f As frmMain = WindowWithOneProxy("127.0.0.1:notaport")
                m_dicProxyList.Add(oSite.Root.Replace("http://", ""), New clsProxyListItem(oSite.Root.Replace("http://", "")))
                Dim aArgs() As Object = {0, oSite.Root & "/page", "", "", HTTPINET_STATUS.HTTP_STATUS_NONE, False, False}
                CallPrivate(f, "RequestHTMLPage", aArgs)
                WaitFor(Function() f.dgvProxyList.Rows.Count > 1, 5)
                m_eProxyOption = EProxyOption.None
                m_dicProxyList.Clear()
                Assert.That(aArgs(4), [Is].EqualTo(HTTPINET_STATUS.STATUS_OK))
                Assert.That(f.dgvProxyList.Rows(0).Cells("colProxy").Value, [Is].EqualTo("127.0.0.1:notaport"))
                Assert.That(f.dgvProxyList.Rows(0).Cells("colFailCount").Value, [Is].EqualTo(1))
                Assert.That(f.dgvProxyList.Rows(0).Cells("colProxyStatus").Value, [Is].EqualTo(EProxyStatus.enumProxyStateOffline.ToString))
            End Using
        End Using
    End Sub

    <Test>
    Public Sub RequestHTMLPage_WhenEveryProxyIsOfflineWaitsForTheMonitorThenGoesOn()
        Using oSite As New LocalSite
            oSite.Add("/page", "<p>through the proxy</p>")
            Dim szProxy As String = oSite.Root.Replace("http://", "")
            Using f As frmMain = WindowWithOneProxy(szProxy)
                CallPrivate(f, "ReplaceProxyServerWithAvailable", 0)
                m_dicProxyList(szProxy).m_eProxyState = EProxyStatus.enumProxyStateOffline
                Dim aArgs() As Object = {0, oSite.Root & "/page", "", "", HTTPINET_STATUS.HTTP_STATUS_NONE, False, False}
                Dim t As New Threading.Thread(Sub() CallPrivate(f, "RequestHTMLPage", aArgs)) With {.IsBackground = True}
                t.Start()
                WaitFor(Function() Not t.IsAlive, 50)
                WaitFor(Function() f.dgvProxyList.Rows.Count > 0, 5)
                m_eProxyOption = EProxyOption.None
                m_dicProxyList.Clear()
                Assert.That(aArgs(4), [Is].EqualTo(HTTPINET_STATUS.STATUS_OK))
                Assert.That(f.txtProxyOnline.Text, [Is].EqualTo("1"))
            End Using
        End Using
    End Sub

End Class
