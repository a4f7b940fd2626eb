Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports LanlezaCore.modGlobal

''' <summary>One keyword item: what the input file gives and what its pages yield.</summary>
Public Class clsKeywordItem
    Public ItemId As Integer = -1
    Public Keywords, SearchKeyword, SearchLocation, WebsiteURL, BaseURL, ContactPageLink As String
    Public BusinessName, Category, Address, PhoneNumber, Suburb, State, PostCode, Country, FaxNumber, Description, ContactName As String
    Public Latitude, Longitude, FacebookURL, TwitterURL, LinkedInURL, MobileURL, Rating, Email, Email2, Email3, Phone2, Phone3, WebsitePhone, Notes As String
    Public IsMobileFriendly As Boolean
    Public PagesVisited As New ArrayList
    Public LinksToVisit As New ArrayList
    Public LinksFound As New ArrayList

    Private Const PATTERN_EMAIL As String = "[A-Za-z0-9._%+-]+@[A-Za-z0-9.-]+\.[A-Za-z]{2,}"
    Private Const PATTERN_PHONE As String = "(?<![\w/.=-])\+?\(?\d{1,4}\)?(?:[ .-]?\d{2,4}){2,4}(?![\w/.-])"

    Public Sub New()
        Clear()
    End Sub

    ''' <summary>The contact page that FindContactPageLink found is the one the record keeps.</summary>
    Public Property ContactPageURL() As String
        Get
            Return ContactPageLink
        End Get
        Set(ByVal value As String)
            ContactPageLink = value
        End Set
    End Property

    Public Sub Clear()
        ItemId = -1
        Keywords = "" : SearchKeyword = "" : SearchLocation = "" : WebsiteURL = "" : BaseURL = "" : ContactPageLink = ""
        BusinessName = "" : Category = "" : Address = "" : PhoneNumber = "" : Suburb = "" : State = "" : PostCode = "" : Country = ""
        FaxNumber = "" : Description = "" : ContactName = "" : Latitude = "" : Longitude = "" : FacebookURL = "" : TwitterURL = ""
        LinkedInURL = "" : MobileURL = "" : Rating = "" : Email = "" : Email2 = "" : Email3 = "" : Phone2 = "" : Phone3 = ""
        WebsitePhone = "" : Notes = ""
        IsMobileFriendly = False
        PagesVisited.Clear() : LinksToVisit.Clear() : LinksFound.Clear()
    End Sub

    Private Shared Function TextOf(ByVal szHtml As String) As String
        Return Regex.Replace(Regex.Replace(szHtml, "<[^>]*>", " "), "\s+", " ").Trim
    End Function

    Private Shared Function MetaContent(ByVal szHtml As String, ByVal szName As String) As String
        Dim m As Match = Regex.Match(szHtml, "<meta[^>]+(?:name|property)\s*=\s*[""']" & Regex.Escape(szName) & "[""'][^>]*content\s*=\s*[""']([^""']*)", RegexOptions.IgnoreCase)
        Return If(m.Success, m.Groups(1).Value.Trim, String.Empty)
    End Function

    ''' <summary>The site's name: og:site_name, else the title up to its first separator.</summary>
    Public Sub ExtractBusinessName(ByVal szPage As String, ByVal szHtml As String)
        BusinessName = MetaContent(szHtml, "og:site_name")
        If BusinessName <> String.Empty Then Exit Sub
        Dim m As Match = Regex.Match(szHtml, "<title[^>]*>([\s\S]*?)</title>", RegexOptions.IgnoreCase)
        If m.Success Then BusinessName = Regex.Split(TextOf(m.Groups(1).Value), "\s[-|:]\s")(0).Trim
    End Sub

    Public Sub ExtractDescription(ByVal szPage As String, ByVal szHtml As String)
        Description = MetaContent(szHtml, "description")
    End Sub

    Public Sub ExtractAddress(ByVal szPage As String, ByVal szHtml As String)
        Dim m As Match = Regex.Match(szHtml, "<address[^>]*>([\s\S]*?)</address>", RegexOptions.IgnoreCase)
        If m.Success Then Address = TextOf(m.Groups(1).Value)
    End Sub

    ''' <summary>The page's e-mails in order, less those of the settings' filter, each once.</summary>
    Private Function EmailsOf(ByVal szHtml As String) As List(Of String)
        Dim lst As New List(Of String)
        For Each m As Match In Regex.Matches(szHtml, PATTERN_EMAIL)
            Dim szEmail As String = m.Value.TrimEnd("."c).ToLower
            Dim bFiltered As Boolean = False
            For Each szFilter As String In m_alFilterEmails
                If String.Equals(szFilter, szEmail, StringComparison.OrdinalIgnoreCase) Then bFiltered = True
            Next
            If Not bFiltered AndAlso Not lst.Contains(szEmail) Then lst.Add(szEmail)
        Next
        Return lst
    End Function

    Private Shared Function PhonesOf(ByVal szHtml As String) As List(Of String)
        Dim lst As New List(Of String)
        For Each m As Match In Regex.Matches(TextOf(szHtml), PATTERN_PHONE)
            Dim szPhone As String = m.Value.Trim
            If Regex.Replace(szPhone, "\D", "").Length >= 7 AndAlso Not lst.Contains(szPhone) Then lst.Add(szPhone)
        Next
        Return lst
    End Function

    Public Sub ExtractEmail(ByVal szPage As String, ByVal szHtml As String)
        Dim lst As List(Of String) = EmailsOf(szHtml)
        If lst.Count > 0 Then Email = lst(0)
    End Sub

    Public Sub ExtractWebsitePhone(ByVal szPage As String, ByVal szHtml As String)
        Dim lst As List(Of String) = PhonesOf(szHtml)
        If lst.Count > 0 Then WebsitePhone = lst(0)
    End Sub

    ''' <summary>Puts the values other than the first into the second and third places, in page order.</summary>
    Private Shared Sub FillSecondAndThird(ByVal lstValues As List(Of String), ByVal szFirst As String, ByRef szSecond As String, ByRef szThird As String)
        For Each szValue As String In lstValues
            If szValue = szFirst OrElse szValue = szSecond OrElse szValue = szThird Then Continue For
            If szSecond = String.Empty Then
                szSecond = szValue
            ElseIf szThird = String.Empty Then
                szThird = szValue
            End If
        Next
    End Sub

    Public Sub ExtractEmails(ByVal szPage As String, ByVal szHtml As String, ByVal bAppend As Boolean)
        FillSecondAndThird(EmailsOf(szHtml), Email, Email2, Email3)
    End Sub

    Public Sub ExtractPhones(ByVal szPage As String, ByVal szHtml As String, ByVal bAppend As Boolean)
        FillSecondAndThird(PhonesOf(szHtml), WebsitePhone, Phone2, Phone3)
    End Sub

    ''' <summary>The first link to the social site into its field (Facebook or Twitter).</summary>
    Public Sub ExtractSocialLink(ByVal szHtml As String, ByVal szDomain As String)
        Dim m As Match = Regex.Match(szHtml, "href\s*=\s*[""'](https?://(?:www\.)?" & Regex.Escape(szDomain) & "/[^""']*)", RegexOptions.IgnoreCase)
        If Not m.Success Then Exit Sub
        If szDomain.StartsWith("facebook") AndAlso FacebookURL = String.Empty Then FacebookURL = m.Groups(1).Value
        If szDomain.StartsWith("twitter") AndAlso TwitterURL = String.Empty Then TwitterURL = m.Groups(1).Value
    End Sub
End Class

''' <summary>Fetches a page over HTTP, through the proxy of the settings when one is set.</summary>
Public Class clsHTTP
    Public Sub GetPage(ByVal szUrl As String, ByRef szHtml As String, ByRef eStatus As HTTPINET_STATUS, ByVal bPost As Boolean, ByRef szCookies As String, _
                       ByVal oEncoding As Encoding, ByVal bAllowRedirect As Boolean, ByVal iTimeoutMs As Integer, ByVal bMobileAgent As Boolean, ByRef szFinalUrl As String, ByVal szPostData As String)
        Dim oResponse As HttpWebResponse = Nothing
        Try
            Dim oRequest As HttpWebRequest = CType(WebRequest.Create(szUrl), HttpWebRequest)
            oRequest.AllowAutoRedirect = bAllowRedirect
            oRequest.Timeout = If(iTimeoutMs > 0, iTimeoutMs, 30000)
            oRequest.UserAgent = If(bMobileAgent, "Mozilla/5.0 (iPhone; CPU iPhone OS 10_0 like Mac OS X) Mobile", m_szUserAgent1)
            oRequest.CookieContainer = New CookieContainer
            If szCookies <> String.Empty Then oRequest.CookieContainer.SetCookies(oRequest.RequestUri, szCookies)
            If m_eProxyOption <> EProxyOption.None AndAlso m_szProxyInUseAddress <> String.Empty Then
                Dim aProxy() As String = m_szProxyInUseAddress.Split(":"c)
                oRequest.Proxy = New WebProxy(aProxy(0), CInt(aProxy(1)))
                If aProxy.Length > 3 Then oRequest.Proxy.Credentials = New NetworkCredential(aProxy(2), aProxy(3))
            End If
            If bPost Then
                oRequest.Method = "POST"
                oRequest.ContentType = "application/x-www-form-urlencoded"
                Dim aData() As Byte = oEncoding.GetBytes(szPostData)
                oRequest.GetRequestStream().Write(aData, 0, aData.Length)
            End If
            oResponse = CType(oRequest.GetResponse(), HttpWebResponse)
        Catch ex As WebException
            oResponse = TryCast(ex.Response, HttpWebResponse)
            If oResponse Is Nothing Then
                eStatus = If(ex.Status = WebExceptionStatus.Timeout, HTTPINET_STATUS.REQUEST_TIMEOUT, HTTPINET_STATUS.HTTP_STATUS_NONE)
                Exit Sub
            End If
        Catch ex As Exception
            eStatus = HTTPINET_STATUS.HTTP_STATUS_NONE
            Exit Sub
        End Try
        Using oResponse
            eStatus = CType(CInt(oResponse.StatusCode), HTTPINET_STATUS)
            szFinalUrl = oResponse.ResponseUri.AbsoluteUri
            szCookies = oResponse.Headers("Set-Cookie") & ""
            Dim oPageEncoding As Encoding = oEncoding
            Try
                If oResponse.CharacterSet <> String.Empty Then oPageEncoding = Encoding.GetEncoding(oResponse.CharacterSet)
            Catch ex As ArgumentException
            End Try
            Using oReader As New StreamReader(oResponse.GetResponseStream(), oPageEncoding)
                szHtml = oReader.ReadToEnd()
            End Using
        End Using
    End Sub
End Class
