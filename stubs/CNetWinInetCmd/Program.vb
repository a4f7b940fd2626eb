' Stand-in for the page-fetch helper program that the main window starts with Shell. It fetches
' the page it is given (through the given proxy, with the given user agent) and answers through
' the program's cache folder: Cache\Answer_<window>_<slot>.htm, the HTTP status on the first line
' and the page after it.
Imports System.IO
Imports System.Net

Module Program

    ' The command line holds, "|" between: window, slot, base URL, next URL, proxy, use
    ' proxy, page file, proxy in use, window name, trapped, user agent ("-" stands for an empty
    ' next URL or no proxy).
    Function Main(ByVal aCommandLine() As String) As Integer
        Dim aArgs() As String = String.Join(" ", aCommandLine).Split("|"c)
        Dim szProgram As String = Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, Path.DirectorySeparatorChar)
        Dim szFolder As String = Path.Combine(Path.GetDirectoryName(szProgram), "Cache")
        Dim szUrl As String = aArgs(2).Replace("%22", """")
        If aArgs(3) <> "-" Then szUrl = aArgs(3) & Web.HttpUtility.UrlEncode(szUrl)
        Dim iStatus As Integer = 0
        Dim szPage As String = String.Empty
        Try
            Dim oRequest As HttpWebRequest = CType(WebRequest.Create(szUrl), HttpWebRequest)
            oRequest.UserAgent = aArgs(10)
            oRequest.Timeout = 60000
            If aArgs(7) <> "-" AndAlso aArgs(7) <> String.Empty Then
                Dim aProxy() As String = aArgs(7).Split(":"c)
                oRequest.Proxy = New WebProxy(aProxy(0), CInt(aProxy(1)))
                If aProxy.Length > 3 Then oRequest.Proxy.Credentials = New NetworkCredential(aProxy(2), aProxy(3))
            End If
            Dim oResponse As HttpWebResponse
            Try
                oResponse = CType(oRequest.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                oResponse = CType(ex.Response, HttpWebResponse)
            End Try
            iStatus = CInt(oResponse.StatusCode)
            Using oReader As New StreamReader(oResponse.GetResponseStream())
                szPage = oReader.ReadToEnd()
            End Using
            If aArgs(6) <> String.Empty Then File.WriteAllText(aArgs(6), szPage)
        Catch ex As WebException
            If ex.Status = WebExceptionStatus.Timeout Then iStatus = 408
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is UriFormatException
            ' A proxy the helper cannot use (its port is missing or not a number) gets no answer, status 0.
        End Try
        Directory.CreateDirectory(szFolder)
        Dim szAnswer As String = Path.Combine(szFolder, "Answer_" & aArgs(0) & "_" & aArgs(1))
        File.WriteAllText(szAnswer & ".tmp", iStatus & vbLf & szPage)
        If File.Exists(szAnswer & ".htm") Then File.Delete(szAnswer & ".htm")
        File.Move(szAnswer & ".tmp", szAnswer & ".htm")
        Return 0
    End Function

End Module
