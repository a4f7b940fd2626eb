Imports System.Threading

''' <summary>The jobs of the main window, each as the program starts it.</summary>
<TestFixture, NonParallelizable>
Public Class MainWindowTests

    <SetUp>
    Public Sub ClearProgramFiles()
        For Each szName As String In New String() {PATH_TEMP_DATABASE, PATH_KEYWORDS_FILE, FILENAME_WAITING_RECORDS_ON_DISK, FILENAME_CNETCMD}
            If File.Exists(StartupFile(szName)) Then File.Delete(StartupFile(szName))
        Next
        DeleteAllYPCacheFiles()
        m_eAppState = EAppState.EAS_READY
        m_iMaxConcurrentWorker = 2
    End Sub

    <Test>
    Public Sub Start_LoadCreatesTheGridsAndTheDatabase()
        Using f As frmMain = LoadedMainWindow()
            Assert.That(f.dgvMain.Columns.Count, [Is].EqualTo(13))
            Assert.That(f.dgvDisplay.Columns.Contains("colBusinessName") AndAlso f.dgvDisplay.Columns.Contains("colUrlTwitter"))
            Assert.That(f.dgvProxyList.Columns.Count, [Is].EqualTo(7))
            Assert.That(f.Text, Does.Contain("trial"))
            Assert.That(File.Exists(StartupFile(PATH_TEMP_DATABASE)))
        End Using
    End Sub

    Private Sub WriteCache(ByVal ParamArray aLines() As String)
        Directory.CreateDirectory(StartupFile(SUBDIRECTORY_CACHE))
        File.WriteAllLines(StartupFile(SUBDIRECTORY_CACHE & clsYPScrapeCache.FILENAME_EXTRACTIONS), aLines)
    End Sub

    <Test>
    Public Sub RestoreFromCache_PartialExtractionPausesUntilDoubleClick()
        WriteCache("1" & vbTab & "2" & vbTab & "http://a.test/" & vbTab & "Alpha" & vbTab & "1" & vbTab & "5" & vbTab & "2026-01-02 03:04:05" & vbTab & "120" & vbTab & "120" & vbTab & "120" & vbTab & "N/A", _
                   "2" & vbTab & "1" & vbTab & "http://b.test/" & vbTab & "Beta" & vbTab & "1" & vbTab & "To" & vbTab & "2026-01-02 03:04:05" & vbTab & "50" & vbTab & "9" & vbTab & "9" & vbTab & "http://b.test/?p=3")
        File.WriteAllLines(StartupFile(FILENAME_WAITING_RECORDS_ON_DISK), New String() {"r1", "r2", "r1"})
        Using f As frmMain = LoadedMainWindow()
            CallPrivate(f, "ExtractYellowPagesData")
            Dim rows As DataGridViewRowCollection = f.dgvMain.Rows
            Assert.That(rows.Count, [Is].EqualTo(2))
            Assert.That(rows(0).DefaultCellStyle.BackColor, [Is].EqualTo(Color.LawnGreen))
            Assert.That(rows(1).DefaultCellStyle.BackColor, [Is].EqualTo(Color.PeachPuff))
            Assert.That(rows(1).Cells("colRecordsExtracted").Value, [Is].EqualTo(3))
            Assert.That(rows(1).Cells("colRecordsExtractedUnique").Value, [Is].EqualTo(2))
            Assert.That(rows(1).Cells("colTotalRecords").Value, [Is].EqualTo(122))
            Assert.That(m_eAppState, [Is].EqualTo(EAppState.ePAUSED))
            Assert.That(f.cmdStart.Text, [Is].EqualTo(FORMAT_DOUBLE_CLICK_TO_CONTINUE))
            Assert.That(File.Exists(StartupFile(FILENAME_WAITING_RECORDS_ON_DISK)), [Is].False)
            Assert.That(f.dgvMain.Enabled, [Is].True)
            CallPrivate(f.dgvMain, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, 1))
            Assert.That(m_eAppState, [Is].EqualTo(EAppState.ProjectRunning))
            Assert.That(f.cmdStart.Text, [Is].EqualTo(TEXT_START))
        End Using
    End Sub

    <Test>
    Public Sub RestoreFromCache_EmptyCacheClearsTheWaitingFileAndLeavesTheProgramReady()
        File.WriteAllText(StartupFile(FILENAME_WAITING_RECORDS_ON_DISK), "r1")
        m_eAppState = EAppState.EAS_NOT_RUNNING
        Using f As frmMain = LoadedMainWindow()
            CallPrivate(f, "ExtractYellowPagesData")
            Assert.That(f.dgvMain.Rows.Count, [Is].EqualTo(0))
            Assert.That(File.Exists(StartupFile(FILENAME_WAITING_RECORDS_ON_DISK)), [Is].False)
            Assert.That(m_eAppState, [Is].EqualTo(EAppState.EAS_READY))
        End Using
    End Sub

    <Test>
    Public Sub RestoreFromCache_AllCompleteReachesTheTrialLimitAndStartsNoRunner()
        WriteCache("1" & vbTab & "2" & vbTab & "http://a.test/" & vbTab & "Alpha" & vbTab & "1" & vbTab & "5" & vbTab & "2026-01-02 03:04:05" & vbTab & "120" & vbTab & "120" & vbTab & "120" & vbTab & "N/A")
        File.WriteAllLines(StartupFile(PATH_KEYWORDS_FILE), New String() {"electrician"})
        Using f As frmMain = LoadedMainWindow()
            Assert.That(ShownChoosingEdition(f), Does.Contain(FORMAT_MSGBOX_PARTIAL_EXTRACTION_LICENCE_EXPIRED_LIMIT_REACH))
            Assert.That(m_eAppState, [Is].EqualTo(EAppState.EAS_EXPIRED))
            Assert.That(GetPrivate(f, "m_threadYPFreeRunner"), [Is].Null)
        End Using
    End Sub

    <Test>
    Public Sub RestoreFromCache_AutoContinueFileNamesTheExtraction()
        WriteCache("3" & vbTab & "0" & vbTab & "http://c.test/" & vbTab & "Gamma" & vbTab & "1" & vbTab & "To" & vbTab & "2026-01-02 03:04:05" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "http://c.test/?p=2")
        File.WriteAllText(StartupFile(FILENAME_CNETCMD), "")
        Dim szMessage As String = Nothing
        Using f As frmMain = LoadedMainWindow()
            Answer(Function(d) d IsNot f, Sub(d)
                                              szMessage = MessageText(d)
                                              d.Close()
                                          End Sub)
            CallPrivate(f, "ExtractYellowPagesData")
            Assert.That(f.dgvMain.Rows(0).DefaultCellStyle.BackColor, [Is].EqualTo(Color.PeachPuff))
            Assert.That(szMessage, Does.Contain("Gamma"))
            Assert.That(f.cmdKeywordsAdd.Enabled, [Is].True)
            Assert.That(f.cmdStart.Enabled, [Is].False)
        End Using
    End Sub

End Class
