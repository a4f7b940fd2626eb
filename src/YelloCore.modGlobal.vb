Namespace Global.YelloCore

    ''' <summary>
    ''' The program's shared states, status codes, constants and settings. One name per state is
    ''' given the value of the name it repeats, so every file reads the same state.
    ''' </summary>
    Public Module modGlobal

        Public Enum ErrorCode
            ERROR_SUCCESS = 0
            EC_FAILURE = 1
            EC_PROXIES_EXPIRED = 2
            EC_RECORDS_EXTRACTED_REACH_THRESHOLD = 3
            WinsockInitiateFailed = 4
        End Enum

        Public Enum HTTPINET_STATUS
            HTTP_STATUS_NONE = 0
            STATUS_OK = 200
            UNAUTHORIZED = 401
            NOT_FOUND = 404
            REQUEST_TIMEOUT = 408
            INTERNAL_SERVER_ERROR = 500
        End Enum

        Public Enum EAppState
            EAS_READY = 0
            UserIdle = EAS_READY
            EAS_NOT_RUNNING = 1
            ePAUSED = EAS_NOT_RUNNING
            ProjectRunning = 2
            EAS_EXPIRED = 3
        End Enum

        Public Enum EProxyOption
            None = 0
            enumProxyNoProxy = None
            Proxy_OFF = None
            Custom = 1
            PS_AUTOMATIC = Custom
            Proxy_MANUAL = Custom
            List = 2
            PS_MANUAL = List
            Proxy_PAC = List
        End Enum

        Public Enum EProxyStatus
            enumProxyStateOnline = 0
            enumProxyStateReserved = 1
            enumProxyStateOffline = 2
        End Enum

        Public Enum ELicenseMode
            Trial = 0
            ELM_TRIAL = Trial
            Periodic = 1
            ELM_PRE_LICENSE = 9
        End Enum

        Public Enum EAppEdition
            Lite = 0
            Pro = 1
            Unlimited = 2
        End Enum

        Public Enum EKeywordsScrapeState
            ENS_NOT_EXTRACTED = 0
            EKS_ALL_RECORDS_NOT_EXTRACTED = 1
            EKS_EXTRACTED_ALL_RECORDS = 2
            enumKeywordsScrapeStateRunning = 3
        End Enum

        Public Enum ECountry
            Other = 0
            Singapore = 1
        End Enum

        ''' <summary>The Windows message layout of the page-fetch helper's answer.</summary>
        Public Structure COPYDATASTRUCT
            Public dwData As IntPtr
            Public cbData As Integer
            Public lpData As IntPtr
        End Structure

        Public Const FORMAT_DATE_TIME_CULTURE_INFO_EN_US As String = "en-US"
        Public Const FORMAT_DATE_TIME_US_FULL As String = "MM/dd/yyyy HH:mm:ss"
        Public Const FORMAT_DATE_TIME_US As String = "yyyyMMdd_HHmmss"
        Public Const FORMAT_NOT_AVAILABLE As String = "N/A"
        Public Const FORMAT_COMPLETED_WITH_NO_ERROR As String = "Completed"
        Public Const FORMAT_COMPLETED_WITH_ERRORS As String = "Completed with errors"
        Public Const FORMAT_NOT_COMPLETED As String = "Not completed"
        Public Const FORMAT_SCRAPE_STATIC As String = "Restoring extraction "
        Public Const FORMAT_DOUBLE_CLICK_TO_CONTINUE As String = "Double click to continue"
        Public Const FORMAT_MSGBOX_PARTIAL_EXTRACTION_PLEASE_WAIT_AUTO_CONTINUE_A As String = "The extraction '"
        Public Const FORMAT_MSGBOX_PARTIAL_EXTRACTION_PLEASE_WAIT_AUTO_CONTINUE_B As String = "' did not complete. Please wait, it continues automatically."
        Public Const FORMAT_MSGBOX_PARTIAL_EXTRACTION_LICENCE_EXPIRED_LIMIT_REACH As String = "All records were extracted: the trial limit is reached."
        Public Const FORMAT_MSGBOX_PARTIAL_EXTRACTION_LICENCE_EXPIRED_YOUR_ARE_REG As String = "All records were extracted."
        Public Const FORMAT_TRIAL_EDITION As String = "Edition"
        Public Const FORMAT_PRELICENCE_PREV_PURCHASED_DES As String = "Workers at start"
        Public Const FORMAT_PRELICENCE_HAVE_PURCHASED_REV As String = "Workers at most"
        Public Const FORMAT_PRELICENCE_DONT_HAVENT_PURCHASED As String = "Licence bought before"
        Public Const FILE_EDITION_PRELICENCE As String = "Pre-licence"
        Public Const FORMAT_PLATIN_ONLINE As String = "Price"
        Public Const FORMAT_PLATIN_ONLINE_PRICE As String = "US$ "
        Public Const FORMAT_PLATIN_ONLINE_PRICE_PRINT As String = " online"
        Public Const FORMAT_LBL_TRIAL_VERSION_OF As String = " - trial version "
        Public Const FORMAT_TRUE As String = "True"
        Public Const FORMAT_ZERO_LENGTH_STRING_PREVENTS_DBNULL As String = "-"
        Public Const FORMAT_CNETEXE_OUTPUT_ZERO_LENGTH_KEYWORDS_USED As String = "-"
        Public Const FORMAT_HTML_PAGE_NAME_ES1_THREAD As String = "\thread_"
        Public Const FORMAT_HTML_PAGE_NAME_ES1_THREAD_END As String = "_"
        Public Const FORMAT_HTML_PAGE_NAME_ES1_THREAD_EXT As String = ".htm"
        Public Const FORMAT_HTML_PAGE_NAME_ES1_CONTINUE As String = "\continue_"
        Public Const FORMAT_HTML_PAGE_NAME_ES1_CONTINUE_EXT As String = ".htm"

        ''' <summary>
        ''' The helper's command line: its fields are joined by a quoted "|", so they reach the helper
        ''' as one line with every empty field kept; a quoted "|" inside a URL is swapped for %22.
        ''' </summary>
        Public Const FILENAME_CNET_WININET_CMD As String = "\CNetWinInetCmd.exe "
        Public Const FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES As String = """|"""
        Public Const FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES_REPLACE As String = "%22"
        Public Const FILENAME_VB_SCRIPTS_WORKAROUND_PROXY As String = FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES
        Public Const FILENAME_VB_SCRIPTS_WORKAROUND_HTML_PAGE As String = FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES
        Public Const FILENAME_VB_SCRIPTS_WORKAROUND_NO_HTML_PAGE As String = """||"""
        Public Const FILENAME_VB_SCRIPTS_WORKAROUND_TRAPPED_NOT_CHECKED As String = FILENAME_VB_SCRIPTS_WORKAROUND_DOUBLE_QUOTES
        Public Const FILENAME_TRAPPED_CHECKED As String = "Trapped"
        Public Const FILENAME_CNETCMD As String = "\CNetCmd.txt"
        Public Const FILENAME_WAITING_RECORDS_ON_DISK As String = "\Cache\WaitingRecords.txt"
        Public Const SUBDIRECTORY_CACHE As String = "\Cache"
        Public Const SUBDIRECTORY_ASPX_POSTBACKS As String = "\Postbacks\"
        Public Const WORKER_PROCESS_NAME As String = "CNetWinInetCmd"

        Public Const PATH_OPTIONS_FILE As String = "\Settings.ini"
        Public Const PATH_KEYWORDS_FILE As String = "\Keywords.txt"
        Public Const PATH_TEMP_PROJECT_FILE As String = "\Project.tmp"
        Public Const PATH_TEMP_DATABASE As String = "\Database.xml"
        Public Const PATH_PROXY_LIST_FILE As String = "\ProxyList.txt"
        Public Const PATH_PROXY_LIST_TEMP As String = "\ProxyList.tmp"
        Public Const PATH_PCINFO_FOLDER As String = "\PCInfo"
        Public Const RES_TEMP_DATABASE As String = "BribeNia.Database.xml"

        Public Const MSG_CONFIRM_NEW_PROJECT As String = "Start a new project? The current results are cleared."
        Public Const TEXT_START As String = "Start"
        Public Const TEXT_LICENSE_TRIAL As String = "Trial licence: install a licence key to register."
        Public Const TEXT_EXTRACT_MODE_FAST As String = "Fast (index page only)"
        Public Const TEXT_EXTRACT_MODE_DETAIL As String = "Detailed"
        Public Const FILTER_EMAILS_DELIMITER As String = ";"
        Public Const FILTER_EMAILS_STRIP As String = vbCrLf
        Public Const FILTER_EMAILS_EMPTY_ENTRY As String = ",,"
        Public Const PROXY_ADDRESS_SEPARATOR As String = ":"

        ' proxy settings, read by the main window and the archive browser
        Public m_eProxyOption As EProxyOption = EProxyOption.None
        Public m_szProxyInUseAddress As String = String.Empty
        Public m_szPrimaryProxyAddress As String = String.Empty
        Public m_oSyncLockProxyInUseAddress As New Object
        Public m_bLowProxyCountWarningShown As Boolean
        Public m_szProxyCustIP As String = String.Empty
        Public m_szProxyCustPort As String = String.Empty
        Public m_bProxyCustLogin As Boolean
        Public m_szProxyCustLoginId As String = String.Empty
        Public m_szProxyCustLoginPwd As String = String.Empty
        Public m_szProxyListPath As String = String.Empty
        Public m_bProxyListUpdateStatus As Boolean
        Public m_bProxyListLowProxyCountWarning As Boolean
        Public m_bProxyListNoIERunning As Boolean

        ' options of the settings dialog, written by WriteOptionsFile
        Public m_bOptionExtractIndexPageOnly As Boolean = True
        Public m_bOptionWebsiteGenericExtract As Boolean = True
        Public m_bOptionYPIndexPageTextLog As Boolean
        Public m_bOptionYPIndexPageImageLog As Boolean
        Public m_bOptionRemoveDupRecord As Boolean
        Public m_iOptionRecordsToExtractMax As Integer = -1
        Public m_szOptionExportFolder As String = String.Empty
        Public m_eOptionExportFormat As Integer
        Public m_szOptionFilterEmails As String = String.Empty
        Public m_alFilterEmails As New ArrayList
        Public m_eExportCsvValueSeparator As Integer
        Public m_bExportCsvIncludeHeaders As Boolean = True
        Public m_bExportCsvSafeMode As Boolean
        Public m_szOptionExportFields As String = String.Empty
        Public m_eExportMultiItemsDelimitedChar As Integer
        Public m_szExportMultiItemsDelimitedChar As String = ";"
        Public m_iMaxConcurrentWorker As Integer = 2
        Public m_bLeadsSponsorAds As Boolean
        Public m_bLeadsDetectMobileFriendly As Boolean
        Public m_bLeadsDetectFlashBased As Boolean
        Public m_bLeadsGetWebTitle As Boolean
        Public m_bLeadsGetWebMetaKeywords As Boolean
        Public m_bLeadsGetWebMetaDesc As Boolean
        Public m_bLeadsWhoisInfoLookup As Boolean
        Public m_bEmailNotifyEnabled As Boolean
        Public m_szEmailSenderName As String = String.Empty
        Public m_szEmailSenderEmail As String = String.Empty
        Public m_szEmailRecipientEmails As String = String.Empty
        Public m_szEmailSmtpServer As String = String.Empty
        Public m_szEmailSmtpPort As String = String.Empty
        Public m_szEmailUsername As String = String.Empty
        Public m_szEmailPassword As String = String.Empty
        Public m_bEmailSSL As Boolean
        Public m_szEmailSubject As String = String.Empty
        Public m_szEmailBody As String = String.Empty
        Public m_bForceRestartApp As Boolean
        Public m_eCountry As ECountry = ECountry.Other
        Public m_szUserAgent1 As String = "Mozilla/5.0 (X11; Linux x86_64)"
        Public m_szSearchSiteUrl As String = "http://127.0.0.1:8080/search?q="
        Public m_szTimeServer As String = "127.0.0.1"

    End Module

End Namespace
