Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>The program's objects and the helpers that every part uses.</summary>
Public Module ModGlobal

    Public Const ANSWER_PREFIX As String = "Answer_"

    Public m_szAppProductName As String = "BribeNia"
    Public m_szAppProductVersion As String = Application.ProductVersion
    Public m_szPurchaseWeblink As String = String.Empty
    Public m_iMainWindowHandle As Integer
    Public m_eAppState As EAppState = EAppState.EAS_READY
    Public m_oLicense As New clsLicense
    Public m_oNewVersion As New clsNewVersion
    Public m_moDatabase As clsYTFreeDB
    Public m_moProxy As New clsProxyTools
    Public m_oUrlTools As New clsUrlTools
    Public m_dicProxyList As New Dictionary(Of String, clsProxyListItem)
    Private m_oRandom As New Random
    Private m_oLockLog As New Object

    ''' <summary>The address without the proxy prefix that the archive browser puts in front.</summary>
    Public Function StripProxy(ByVal szUrl As String) As String
        Dim aProxy() As String = m_szProxyInUseAddress.Split(":"c)
        If aProxy.Length > 3 Then
            Dim szPrefix As String = "http://" & Web.HttpUtility.UrlEncode(aProxy(2)) & ":" & Web.HttpUtility.UrlEncode(aProxy(3)) & "@" & aProxy(0) & ":" & aProxy(1) & "/"
            If szUrl.StartsWith(szPrefix) Then Return "http://" & szUrl.Substring(szPrefix.Length)
        End If
        Return szUrl
    End Function

    Public Function GenerateRandomNumber(ByVal iMin As Integer, ByVal iMax As Integer) As Integer
        SyncLock m_oRandom
            Return m_oRandom.Next(iMin, iMax + 1)
        End SyncLock
    End Function

    Public Sub DebugMsg(ByVal iWorker As Integer, ByVal szPath As String, ByVal szSource As String, ByVal szMsg As String)
        SyncLock m_oLockLog
            Directory.CreateDirectory(Path.GetDirectoryName(szPath))
            File.AppendAllText(szPath, Now.ToString("yyyy-MM-dd HH:mm:ss") & " [" & iWorker & "] " & szSource & vbCrLf & szMsg & vbCrLf)
        End SyncLock
    End Sub

    ''' <summary>Leaves out scripts, styles and comments, which hold no text a reader sees.</summary>
    Public Function PreprocessHtmlPage(ByVal szHtml As String) As String
        Return Regex.Replace(szHtml, "<script[\s\S]*?</script>|<style[\s\S]*?</style>|<!--[\s\S]*?-->", " ", RegexOptions.IgnoreCase)
    End Function

    Public Sub FixHtmlChar(ByRef szHtml As String)
        szHtml = szHtml.Replace(ChrW(160), " ").Replace(vbTab, " ")
    End Sub

    Public Function IsMobileWebpage(ByVal szHtml As String) As Boolean
        Return Regex.IsMatch(szHtml, "<meta[^>]+name\s*=\s*[""']viewport", RegexOptions.IgnoreCase)
    End Function

    Public Function GetBaseURL(ByVal szUrl As String) As String
        Dim oUri As Uri = Nothing
        If Uri.TryCreate(szUrl, UriKind.Absolute, oUri) Then Return oUri.GetLeftPart(UriPartial.Authority)
        Return szUrl
    End Function

    Public Sub SaveEmbeddedFile(ByVal szResource As String, ByVal szPath As String)
        Using oStream As Stream = GetType(ModGlobal).Assembly.GetManifestResourceStream(szResource), oFile As FileStream = File.Create(szPath)
            oStream.CopyTo(oFile)
        End Using
    End Sub

    Public Sub DeleteAllYPCacheFiles()
        Dim szFolder As String = Application.StartupPath & SUBDIRECTORY_CACHE
        If Not Directory.Exists(szFolder) Then Exit Sub
        For Each szFile As String In Directory.GetFiles(szFolder)
            Try
                File.Delete(szFile)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>Deletes the saved extractions and, or, the saved pages of the cache folder.</summary>
    Public Sub DeleteYPCache(ByVal bExtractions As Boolean, ByVal bPages As Boolean)
        Dim szFolder As String = Application.StartupPath & SUBDIRECTORY_CACHE
        If bExtractions AndAlso File.Exists(szFolder & clsYPScrapeCache.FILENAME_EXTRACTIONS) Then File.Delete(szFolder & clsYPScrapeCache.FILENAME_EXTRACTIONS)
        If bPages AndAlso Directory.Exists(szFolder) Then
            For Each szFile As String In Directory.GetFiles(szFolder, "Page_*.htm")
                File.Delete(szFile)
            Next
        End If
    End Sub

    ''' <summary>A page saved in the cache folder for this base and next address, as Page_NAME.htm.</summary>
    Public Function ReadHtmlPageFromCacheFolder(ByVal szUrlBase As String, ByVal szUrlNext As String, ByRef szPage As String) As ErrorCode
        Dim szFile As String = Application.StartupPath & SUBDIRECTORY_CACHE & "\Page_" & Regex.Replace(szUrlBase & szUrlNext, "[^A-Za-z0-9]", "_") & ".htm"
        If Not File.Exists(szFile) Then Return ErrorCode.EC_FAILURE
        szPage = File.ReadAllText(szFile)
        Return ErrorCode.ERROR_SUCCESS
    End Function

    ''' <summary>Reads the date from the internet time server of the settings (RFC 868, port 37).</summary>
    Public Function GetInternetDateTime(ByRef dtInternet As Date, ByVal iTry As Integer) As ErrorCode
        Try
            Using oClient As New Net.Sockets.TcpClient(m_szTimeServer, 37)
                Dim aBytes(3) As Byte
                oClient.GetStream().Read(aBytes, 0, 4)
                dtInternet = New Date(1900, 1, 1).AddSeconds((CLng(aBytes(0)) << 24) Or (CLng(aBytes(1)) << 16) Or (CLng(aBytes(2)) << 8) Or aBytes(3))
            End Using
            Return ErrorCode.ERROR_SUCCESS
        Catch ex As Exception
            Return ErrorCode.WinsockInitiateFailed
        End Try
    End Function

    ''' <summary>Reads the settings file (NAME=VALUE lines) into the options.</summary>
    Public Sub ReadOptionsFile()
        Dim szPath As String = Application.StartupPath & PATH_OPTIONS_FILE
        If Not File.Exists(szPath) Then Exit Sub
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each szLine As String In File.ReadAllLines(szPath)
            Dim i As Integer = szLine.IndexOf("="c)
            If i > 0 AndAlso Not szLine.StartsWith(";") Then d(szLine.Substring(0, i).Trim) = szLine.Substring(i + 1).Replace("\n", vbCrLf)
        Next
        Dim s = Function(k As String, def As String) If(d.ContainsKey(k), d(k), def)
        Dim b = Function(k As String, def As Boolean) CBool(s(k, def.ToString))
        Dim n = Function(k As String, def As Integer) CInt(s(k, def.ToString))
        m_bOptionExtractIndexPageOnly = b("ExtractIndexPageOnly", m_bOptionExtractIndexPageOnly)
        m_bOptionWebsiteGenericExtract = b("WebsiteGenericExtract", m_bOptionWebsiteGenericExtract)
        m_bOptionYPIndexPageTextLog = b("IndexPageTextLog", False)
        m_bOptionYPIndexPageImageLog = b("IndexPageImageLog", False)
        m_bOptionRemoveDupRecord = b("RemoveDupRecord", False)
        m_iOptionRecordsToExtractMax = n("RecordsToExtractMax", -1)
        m_szOptionExportFolder = s("ExportFolder", "")
        m_eOptionExportFormat = n("ExportFormat", 0)
        m_szOptionFilterEmails = s("FilterEmails", "")
        m_alFilterEmails.Clear()
        For Each szEmail As String In m_szOptionFilterEmails.Split(","c)
            If szEmail.Trim <> String.Empty Then m_alFilterEmails.Add(szEmail.Trim)
        Next
        m_eExportCsvValueSeparator = n("CsvValueSeparator", 0)
        m_bExportCsvIncludeHeaders = b("CsvIncludeHeaders", True)
        m_bExportCsvSafeMode = b("CsvSafeMode", False)
        m_szOptionExportFields = s("ExportFields", "")
        m_eExportMultiItemsDelimitedChar = n("ExportMultiItemsDelimitedChar", 0)
        m_iMaxConcurrentWorker = n("MaxConcurrentWorker", 2)
        m_bLeadsSponsorAds = b("LeadsSponsorAds", False)
        m_bLeadsDetectMobileFriendly = b("LeadsDetectMobileFriendly", False)
        m_bLeadsDetectFlashBased = b("LeadsDetectFlashBased", False)
        m_bLeadsGetWebTitle = b("LeadsGetWebTitle", False)
        m_bLeadsGetWebMetaKeywords = b("LeadsGetWebMetaKeywords", False)
        m_bLeadsGetWebMetaDesc = b("LeadsGetWebMetaDesc", False)
        m_bLeadsWhoisInfoLookup = b("LeadsWhoisInfoLookup", False)
        m_eProxyOption = CType(n("ProxyOption", 0), EProxyOption)
        m_szProxyCustIP = s("ProxyCustIP", "")
        m_szProxyCustPort = s("ProxyCustPort", "")
        m_bProxyCustLogin = b("ProxyCustLogin", False)
        m_szProxyCustLoginId = s("ProxyCustLoginId", "")
        m_szProxyCustLoginPwd = s("ProxyCustLoginPwd", "")
        m_szProxyInUseAddress = s("ProxyInUseAddress", "")
        m_szProxyListPath = s("ProxyListPath", "")
        m_bProxyListUpdateStatus = b("ProxyListUpdateStatus", False)
        m_bProxyListLowProxyCountWarning = b("ProxyListLowProxyCountWarning", False)
        m_bProxyListNoIERunning = b("ProxyListNoIERunning", False)
        m_bEmailNotifyEnabled = b("EmailNotifyEnabled", False)
        m_szEmailSenderName = s("EmailSenderName", "")
        m_szEmailSenderEmail = s("EmailSender", "")
        m_szEmailRecipientEmails = s("EmailRecipients", "")
        m_szEmailSmtpServer = s("EmailSmtp", "")
        m_szEmailSmtpPort = s("EmailPort", "")
        m_szEmailUsername = s("EmailUsername", "")
        m_szEmailPassword = s("EmailPassword", "")
        m_bEmailSSL = b("EmailSSL", False)
        m_szEmailSubject = s("EmailSubject", "")
        m_szEmailBody = s("EmailBody", "")
        m_szUserAgent1 = s("UserAgent", m_szUserAgent1)
        m_szSearchSiteUrl = s("SearchSiteUrl", m_szSearchSiteUrl)
        m_szTimeServer = s("TimeServer", m_szTimeServer)
        m_oNewVersion.m_szAppEditionPrice0 = s("AppEditionPrice0", "")
        m_oNewVersion.m_szAppEditionPrice1 = s("AppEditionPrice1", "")
        m_oNewVersion.m_szAppEditionPrice2 = s("AppEditionPrice2", "")
    End Sub

    ''' <summary>Writes the options back to the settings file, in the form ReadOptionsFile reads.</summary>
    Public Sub WriteOptionsFile()
        Dim sb As New Text.StringBuilder
        Dim w = Sub(k As String, v As Object) sb.AppendLine(k & "=" & CStr(v).Replace(vbCrLf, "\n"))
        w("ExtractIndexPageOnly", m_bOptionExtractIndexPageOnly) : w("WebsiteGenericExtract", m_bOptionWebsiteGenericExtract)
        w("IndexPageTextLog", m_bOptionYPIndexPageTextLog) : w("IndexPageImageLog", m_bOptionYPIndexPageImageLog)
        w("RemoveDupRecord", m_bOptionRemoveDupRecord) : w("RecordsToExtractMax", m_iOptionRecordsToExtractMax)
        w("ExportFolder", m_szOptionExportFolder) : w("ExportFormat", m_eOptionExportFormat)
        w("FilterEmails", String.Join(",", m_alFilterEmails.ToArray())) : w("CsvValueSeparator", m_eExportCsvValueSeparator)
        w("CsvIncludeHeaders", m_bExportCsvIncludeHeaders) : w("CsvSafeMode", m_bExportCsvSafeMode)
        w("ExportFields", m_szOptionExportFields) : w("ExportMultiItemsDelimitedChar", m_eExportMultiItemsDelimitedChar)
        w("MaxConcurrentWorker", m_iMaxConcurrentWorker) : w("LeadsSponsorAds", m_bLeadsSponsorAds)
        w("LeadsDetectMobileFriendly", m_bLeadsDetectMobileFriendly) : w("LeadsDetectFlashBased", m_bLeadsDetectFlashBased)
        w("LeadsGetWebTitle", m_bLeadsGetWebTitle) : w("LeadsGetWebMetaKeywords", m_bLeadsGetWebMetaKeywords)
        w("LeadsGetWebMetaDesc", m_bLeadsGetWebMetaDesc) : w("LeadsWhoisInfoLookup", m_bLeadsWhoisInfoLookup)
        w("ProxyOption", CInt(m_eProxyOption)) : w("ProxyCustIP", m_szProxyCustIP) : w("ProxyCustPort", m_szProxyCustPort)
        w("ProxyCustLogin", m_bProxyCustLogin) : w("ProxyCustLoginId", m_szProxyCustLoginId) : w("ProxyCustLoginPwd", m_szProxyCustLoginPwd)
        w("ProxyInUseAddress", m_szProxyInUseAddress) : w("ProxyListPath", m_szProxyListPath)
        w("ProxyListUpdateStatus", m_bProxyListUpdateStatus) : w("ProxyListLowProxyCountWarning", m_bProxyListLowProxyCountWarning)
        w("ProxyListNoIERunning", m_bProxyListNoIERunning) : w("EmailNotifyEnabled", m_bEmailNotifyEnabled)
        w("EmailSenderName", m_szEmailSenderName) : w("EmailSender", m_szEmailSenderEmail) : w("EmailRecipients", m_szEmailRecipientEmails)
        w("EmailSmtp", m_szEmailSmtpServer) : w("EmailPort", m_szEmailSmtpPort) : w("EmailUsername", m_szEmailUsername)
        w("EmailPassword", m_szEmailPassword) : w("EmailSSL", m_bEmailSSL) : w("EmailSubject", m_szEmailSubject) : w("EmailBody", m_szEmailBody)
        w("UserAgent", m_szUserAgent1) : w("SearchSiteUrl", m_szSearchSiteUrl) : w("TimeServer", m_szTimeServer)
        w("AppEditionPrice0", m_oNewVersion.m_szAppEditionPrice0) : w("AppEditionPrice1", m_oNewVersion.m_szAppEditionPrice1) : w("AppEditionPrice2", m_oNewVersion.m_szAppEditionPrice2)
        File.WriteAllText(Application.StartupPath & PATH_OPTIONS_FILE, sb.ToString)
    End Sub

End Module

Public Module modApp
    Public m_oAppProfile As New clsAppProfile
    Public m_oProxyBrowser As New clsProxyTools
End Module
