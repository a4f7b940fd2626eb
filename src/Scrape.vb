Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' The search site's listing page (each listing marks its fields with the classes
''' business-name, category, phone, address and website) and the records that an interrupted
''' extraction left waiting on disk, one a line.
''' </summary>
Public Class clsYellowPagesScrape
    Private m_alRecords As New ArrayList

    Public Function GetSearchSequence() As String
        Return m_szSearchSiteUrl
    End Function

    Private Shared Function ClassText(ByVal szHtml As String, ByVal szClass As String) As String
        Dim m As Match = Regex.Match(szHtml, "class\s*=\s*[""']" & szClass & "[""'][^>]*>([\s\S]*?)</", RegexOptions.IgnoreCase)
        If Not m.Success Then Return String.Empty
        Return Regex.Replace(Web.HttpUtility.HtmlDecode(m.Groups(1).Value), "\s+", " ").Trim
    End Function

    ''' <summary>Fills the item's empty fields from the first listing of the page.</summary>
    Public Sub ParseSearchPage(ByVal bFirstListing As Boolean, ByVal szHtml As String, ByVal oItem As clsKeywordItem)
        With oItem
            If .BusinessName = String.Empty Then .BusinessName = ClassText(szHtml, "business-name")
            If .Category = String.Empty Then .Category = ClassText(szHtml, "category")
            If .PhoneNumber = String.Empty Then .PhoneNumber = ClassText(szHtml, "phone")
            If .Address = String.Empty Then .Address = ClassText(szHtml, "address")
            If .WebsiteURL = String.Empty Then
                Dim m As Match = Regex.Match(szHtml, "<a[^>]*class\s*=\s*[""']website[""'][^>]*href\s*=\s*[""']([^""']+)", RegexOptions.IgnoreCase)
                If m.Success Then .WebsiteURL = m.Groups(1).Value
            End If
        End With
    End Sub

    Public Function FormatRecordForDisplay(ByVal o As clsKeywordItem, ByVal szId As String, ByVal szDate As String, ByVal szKeyword As String, ByVal szLocation As String) As String
        Return "#" & szId & " " & szKeyword & " / " & szLocation & ": " & o.BusinessName & " - " & o.WebsiteURL & vbCrLf & _
               "  " & o.Email & ", " & o.Email2 & ", " & o.Email3 & " | " & o.WebsitePhone & ", " & o.Phone2 & ", " & o.Phone3 & " | " & o.FacebookURL & " | " & o.TwitterURL
    End Function

    Public Function FormatRecordForLog(ByVal o As clsKeywordItem, ByVal szId As String, ByVal szDate As String, ByVal szKeyword As String, ByVal szLocation As String) As String
        Return String.Join(vbTab, New String() {szId, szDate, szKeyword, szLocation, o.BusinessName, o.Description, o.Address, o.WebsiteURL, o.Email, o.Email2, o.Email3, _
                                                o.WebsitePhone, o.Phone2, o.Phone3, o.FacebookURL, o.TwitterURL, o.ContactPageURL})
    End Function

    Public Function IsExtractedDataWaitingOnDisk(ByVal szPath As String) As ErrorCode
        If Not File.Exists(szPath) Then Return ErrorCode.EC_FAILURE
        m_alRecords.Clear()
        For Each szLine As String In File.ReadAllLines(szPath)
            If szLine.Trim <> String.Empty Then m_alRecords.Add(szLine.Trim)
        Next
        Return If(m_alRecords.Count > 0, ErrorCode.ERROR_SUCCESS, ErrorCode.EC_FAILURE)
    End Function

    ''' <summary>The count of all the waiting records (bTotal) or of the unique ones.</summary>
    Public Function m_aRecordsExtractedUnique(ByVal bTotal As Boolean, ByRef iCount As Integer) As ErrorCode
        SyncLock m_alRecords
            If bTotal Then
                iCount = m_alRecords.Count
            Else
                iCount = m_alRecords.ToArray().Distinct().Count()
            End If
        End SyncLock
        Return ErrorCode.ERROR_SUCCESS
    End Function

    Public Sub DeleteWaitingOnDisk()
        If File.Exists(Application.StartupPath & FILENAME_WAITING_RECORDS_ON_DISK) Then File.Delete(Application.StartupPath & FILENAME_WAITING_RECORDS_ON_DISK)
    End Sub
End Class

''' <summary>
''' The extractions saved in the cache folder, one a line in Cache\Extractions.txt, TAB between:
''' id, state (0 not extracted, 1 partial, 2 complete), base URL, name, page start, page end,
''' start time (yyyy-MM-dd HH:mm:ss), records expected, extracted, unique, next URL.
''' </summary>
Public Class clsYPScrapeCache
    Public Const FILENAME_EXTRACTIONS As String = "\Extractions.txt"

    Public Function CompleteExtractions(ByVal alExtractions As ArrayList) As ErrorCode
        Dim szPath As String = Application.StartupPath & SUBDIRECTORY_CACHE & FILENAME_EXTRACTIONS
        If Not File.Exists(szPath) Then Return ErrorCode.EC_FAILURE
        For Each szLine As String In File.ReadAllLines(szPath)
            Dim a() As String = szLine.Split(ControlChars.Tab)
            If a.Length < 11 Then Continue For
            Dim o As New YelloCore.clsExtraction
            o.m_iId = CInt(a(0))
            o.m_eState = CType(CInt(a(1)), EKeywordsScrapeState)
            o.m_szUrlBase = a(2) : o.m_szName = a(3) : o.m_szPageStart = a(4) : o.m_szPageEnd = a(5)
            o.m_dtStart = Date.ParseExact(a(6), "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            o.m_iRecordsExpected = CInt(a(7)) : o.m_iRecordsExtracted = CInt(a(8)) : o.m_iRecordsExtractedUnique = CInt(a(9))
            o.m_szUrlNext = a(10)
            alExtractions.Add(o)
        Next
        Return If(alExtractions.Count > 0, ErrorCode.ERROR_SUCCESS, ErrorCode.EC_FAILURE)
    End Function
End Class

''' <summary>The runner's current project and search site, and the steps around saving a record.</summary>
Public Module modYPFree
    Public m_YPFree_db As New YelloCore.clsExtraction With {.m_szName = "Website leads"}
    Public m_YPFree_Search As New clsYellowPagesScrape

    ''' <summary>Leaves no line breaks or runs of spaces in the record's text.</summary>
    Public Sub FinalizeKeywordItem(ByVal oItem As clsKeywordItem)
        With oItem
            .BusinessName = Regex.Replace(.BusinessName, "\s+", " ").Trim
            .Description = Regex.Replace(.Description, "\s+", " ").Trim
            .Address = Regex.Replace(.Address, "\s+", " ").Trim
        End With
    End Sub

    ''' <summary>Picks one alternative of each {a|b|c} in the keywords.</summary>
    Public Sub SpinText(ByVal oItem As clsKeywordItem)
        oItem.Keywords = Regex.Replace(oItem.Keywords, "\{([^{}]*)\}", Function(m As Match) m.Groups(1).Value.Split("|"c)(GenerateRandomNumber(0, m.Groups(1).Value.Split("|"c).Length - 1)))
    End Sub
End Module
