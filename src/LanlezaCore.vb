Imports System.IO
Imports System.Text.RegularExpressions

Namespace Global.LanlezaCore

    Public Module modGlobal

        ''' <summary>
        ''' The runner's and the proxy rotation's results. SUCCESS and the no-proxy result share
        ''' the values of YelloCore's ERROR_SUCCESS and EC_PROXIES_EXPIRED.
        ''' </summary>
        Public Enum ErrorCode
            SUCCESS = 0
            FAILURE = 1
            ALL_PROXY_SERVERS_ARE_RESERVED_INUSE_OR_OFFLINE = 2
            KEYWORDS_SCRAPE_COMPLETE = 5
            KEYWORDS_NEXTITEM_ALREADY_IN_PROCESSING = 6
        End Enum

    End Module

    ''' <summary>
    ''' The archive server's rules. An archived page's address is
    ''' server/yelloes/view/NAME/PAGE, and the page says "N matches".
    ''' </summary>
    Public NotInheritable Class UrlHelper

        Public Const ARCHIVE_SERVER_CFG_FILE As String = "\ArchiveServer.cfg"
        Private Const ARCHIVE_VIEW_PATH As String = "/yelloes/view/"
        Private Const ARCHIVE_NOT_AVAILABLE As String = "Not Available"

        ''' <summary>The archive server's address: the first line of the configuration file.</summary>
        Public Shared Function GetArchiveServerCfgFile() As String
            Dim szPath As String = Application.StartupPath & ARCHIVE_SERVER_CFG_FILE
            If File.Exists(szPath) Then
                For Each szLine As String In File.ReadAllLines(szPath)
                    If szLine.Trim <> String.Empty Then Return szLine.Trim.TrimEnd("/"c)
                Next
            End If
            Return "http://127.0.0.1"
        End Function

        Public Shared Function GetProgramVersion() As String
            Return Application.ProductVersion
        End Function

        Public Shared Function GetArchivePageKeyword() As String
            Return "yelloes-archive"
        End Function

        ''' <summary>The NAME part of an archived page's address, or "Not Available".</summary>
        Public Shared Function GetArchiveSiteName(ByVal szUrl As String) As String
            Dim aParts() As String = ArchiveViewParts(szUrl)
            If aParts.Length = 0 OrElse aParts(0) = String.Empty Then Return ARCHIVE_NOT_AVAILABLE
            Return Uri.UnescapeDataString(aParts(0))
        End Function

        ''' <summary>The PAGE part of an archived page's address; page 1 when it names none.</summary>
        Public Shared Function GetArchiveSitePattern(ByVal szUrl As String) As String
            Dim aParts() As String = ArchiveViewParts(szUrl)
            If aParts.Length > 1 AndAlso IsNumeric(aParts(1)) Then Return aParts(1)
            Return "1"
        End Function

        ''' <summary>Reads the "N matches" count of a page into iCount; 0 when the page has none.</summary>
        Public Shared Sub GetArchivePageCounter(ByVal szHtml As String, ByRef iCount As Integer)
            Dim oMatch As Match = Regex.Match(szHtml, "(\d+)\s+match", RegexOptions.IgnoreCase)
            If oMatch.Success Then
                iCount = CInt(oMatch.Groups(1).Value)
            Else
                iCount = 0
            End If
        End Sub

        Private Shared Function ArchiveViewParts(ByVal szUrl As String) As String()
            Dim iStart As Integer = szUrl.ToLower.IndexOf(ARCHIVE_VIEW_PATH)
            If iStart < 0 Then Return New String() {}
            Dim szRest As String = szUrl.Substring(iStart + ARCHIVE_VIEW_PATH.Length).Split("?"c, "#"c)(0)
            Return szRest.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

    End Class

End Namespace
