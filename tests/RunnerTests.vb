Imports System.Threading

''' <summary>The website lead runner and the page-fetch helper, against pages served on 127.0.0.1.</summary>
<TestFixture, NonParallelizable>
Public Class RunnerTests

    Private m_oSite As LocalSite

    <SetUp>
    Public Sub ServePages()
        m_oSite = New LocalSite
        m_oSite.Add("/", "<html><head><title>Acme Plumbing - Home</title><meta name=""description"" content=""Pipes fixed fast""></head><body>" & _
                         "<address>1 Main St, Springfield</address><p>Call 02 9876 5432 or 0411 222 333</p>" & _
                         "<a href=""mailto:info@acme.test"">info@acme.test</a> <a href=""mailto:filtered@acme.test"">x</a>" & _
                         "<a href=""https://www.facebook.com/acme"">fb</a> <a href=""https://twitter.com/acme"">tw</a>" & _
                         "<a class=""nav-contact"" href=""/contact.html"">Contact us</a></body></html>")
        m_oSite.Add("/contact.html", "<html><body>Write to sales@acme.test or call (03) 5555 1234</body></html>")
        m_oSite.Add("/search?q=roofer+Perth", "<div class=""listing""><span class=""business-name"">Top Roofing</span><span class=""phone"">08 1111 2222</span>" & _
                                              "<a class=""website"" href=""" & m_oSite.Root & "/roof"">site</a></div>")
        m_oSite.Add("/roof", "<html><head><title>Top Roofing</title></head><body>roof@top.test</body></html>")
        For Each szName As String In New String() {PATH_TEMP_DATABASE, PATH_KEYWORDS_FILE}
            If File.Exists(StartupFile(szName)) Then File.Delete(StartupFile(szName))
        Next
        DeleteAllYPCacheFiles()
        m_eAppState = EAppState.EAS_READY
        m_eProxyOption = EProxyOption.None
        m_iMaxConcurrentWorker = 1
    End Sub

    ''' <summary>The main window after Load, with the settings of the test in place of the file's.</summary>
    Private Function MainWindow(ByVal bIndexPageOnly As Boolean) As frmMain
        Dim f As frmMain = LoadedMainWindow()
        m_iMaxConcurrentWorker = 1
        m_bOptionExtractIndexPageOnly = bIndexPageOnly
        m_szSearchSiteUrl = m_oSite.Root & "/search?q="
        m_alFilterEmails.Clear()
        m_alFilterEmails.Add("filtered@acme.test")
        Return f
    End Function

    <TearDown>
    Public Sub StopServing()
        m_oSite.Dispose()
    End Sub

    <Test>
    Public Sub Runner_KeywordItemsBecomeSavedLeadRecords()
        File.WriteAllLines(StartupFile(PATH_KEYWORDS_FILE), New String() {"plumber" & vbTab & "Springfield" & vbTab & m_oSite.Root & "/", _
                                                                           "baker" & vbTab & "Shelbyville" & vbTab & m_oSite.Root & "/gone"})
        Using f As frmMain = MainWindow(True)
            CallPrivate(f, "InitAndStartYPFreeRunner")
            WaitFor(Function() f.dgvDisplay.Rows.Count >= 2, 40)
            Assert.That(f.dgvDisplay.Rows.Count, [Is].EqualTo(2))
            Dim oRow As DataGridViewRow = f.dgvDisplay.Rows(0)
            Assert.That(oRow.Cells("colBusinessName").Value, [Is].EqualTo("Acme Plumbing"))
            Assert.That(oRow.Cells("colDesc").Value, [Is].EqualTo("Pipes fixed fast"))
            Assert.That(oRow.Cells("colFullAddress").Value, [Is].EqualTo("1 Main St, Springfield"))
            Assert.That(oRow.Cells("colEmail").Value, [Is].EqualTo("info@acme.test;sales@acme.test;N/A"))
            Assert.That(oRow.Cells("colTelephone").Value, [Is].EqualTo("02 9876 5432;0411 222 333;(03) 5555 1234"))
            Assert.That(oRow.Cells("colUrlFacebook").Value, [Is].EqualTo("https://www.facebook.com/acme"))
            Assert.That(oRow.Cells("colUrlTwitter").Value, [Is].EqualTo("https://twitter.com/acme"))
            Assert.That(f.dgvDisplay.Rows(1).Cells("colBusinessName").Value, [Is].EqualTo("N/A"))
            Assert.That(f.txtDisplay.Text, Does.Contain("Acme Plumbing"))
            Dim iCount As Integer
            m_moDatabase.GetTempOutputRecordCount(False, iCount)
            Assert.That(iCount, [Is].EqualTo(2))
            Assert.That(File.ReadAllText(StartupFile("\Logs\Debug_" & Now.ToString("yyyyMMdd") & ".log")), Does.Contain("sales@acme.test"))
        End Using
    End Sub

    <Test>
    Public Sub Runner_SearchPageIsFetchedThroughTheHelperAndParsed()
        File.WriteAllLines(StartupFile(PATH_KEYWORDS_FILE), New String() {"roofer" & vbTab & "Perth"})
        Using f As frmMain = MainWindow(False)
            CallPrivate(f, "InitAndStartYPFreeRunner")
            WaitFor(Function() f.dgvDisplay.Rows.Count >= 1, 40)
            Assert.That(f.dgvDisplay.Rows(0).Cells("colBusinessName").Value, [Is].EqualTo("Top Roofing"))
            Assert.That(f.dgvDisplay.Rows(0).Cells("colWebsite").Value, [Is].EqualTo(m_oSite.Root & "/roof"))
            Assert.That(f.dgvDisplay.Rows(0).Cells("colEmail").Value, Does.StartWith("roof@top.test"))
        End Using
    End Sub

    <Test>
    Public Sub Runner_WithAProxyEachRowShowsItsOwnRecord()
        File.WriteAllLines(StartupFile(PATH_KEYWORDS_FILE), New String() {"plumber" & vbTab & "Springfield" & vbTab & m_oSite.Root & "/", _
                                                                           "roofer" & vbTab & "Perth" & vbTab & m_oSite.Root & "/roof"})
        Using f As frmMain = MainWindow(True)
            m_eProxyOption = EProxyOption.Custom
            m_szProxyInUseAddress = m_oSite.Root.Replace("http://", "")
            CallPrivate(f, "InitAndStartYPFreeRunner")
            WaitFor(Function() f.dgvDisplay.Rows.Count >= 2, 40)
            m_eProxyOption = EProxyOption.None
            Assert.That(f.dgvDisplay.Rows(0).Cells("colBusinessName").Value, [Is].EqualTo("Acme Plumbing"))
            Assert.That(f.dgvDisplay.Rows(0).Cells("colEmail").Value, [Is].EqualTo("info@acme.test;sales@acme.test;N/A"))
            Assert.That(f.dgvDisplay.Rows(1).Cells("colBusinessName").Value, [Is].EqualTo("Top Roofing"))
        End Using
    End Sub

    <Test>
    Public Sub Runner_AKeywordOnlyLineIsSavedOnceAcrossTwoStarts()
        File.WriteAllLines(StartupFile(PATH_KEYWORDS_FILE), New String() {"electrician"})
        Using f As frmMain = MainWindow(True)
            CallPrivate(f, "InitAndStartYPFreeRunner")
            WaitFor(Function() f.dgvDisplay.Rows.Count >= 1, 40)
            Assert.That(f.dgvDisplay.Rows.Count, [Is].EqualTo(1))
        End Using
        Using f As frmMain = LoadedMainWindow()
            Dim alItems As New ArrayList
            CType(GetPrivate(f, "m_clsYFreeRunner"), clsYTFreeRunner).LoadAllKeywordItemsNotExtracted(alItems)
            Assert.That(alItems.Count, [Is].EqualTo(0))
        End Using
    End Sub

End Class
