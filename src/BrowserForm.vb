Option Strict On
Option Explicit On

Imports System.IO
Imports System.Web
Imports LanlezaCore

Friend NotInheritable Class BrowserForm

#Region "Declaration"

    'For Capture to Image
    Private Declare Function CreateCompatibleBitmap Lib "gdi32" (ByVal hdc As Integer, _
                                                ByVal nWidth As Integer, _
                                                ByVal nHeight As Integer) As Integer

    Private Declare Function DeleteDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer
    Private Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, _
                                    ByVal hObject As Integer) As Integer

    Private Declare Function GetDC Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function OleDraw Lib "ole32" (ByVal pUnk As IntPtr, _
                                    ByVal dwAspect As Integer, _
                                    ByVal hdcDraw As Integer, _
                                    ByRef lprcBounds As Rectangle) As Integer
    Private Declare Function GetSystemMetrics Lib "user32" (ByVal nsmIndex As Integer) As Integer
    Private Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    ''' <summary>
    ''' Lock object held by SetStatus while it writes the status label, so two calls never
    ''' interleave their update.
    ''' </summary>
    Public SyncRoot As Object = New Object
    Private WithEvents m_wbActivex As SHDocVw.WebBrowser
    Public LastUrl As String
    ''' <summary>
    ''' Stays -1 until cmdAdd_Click passes it to UrlHelper.GetArchivePageCounter. CleanUpVariables
    ''' puts it back to -1 on every show and every cancel, so -1 means no page was added.
    ''' </summary>
    Public MatchCount As Integer = -1
    ''' <summary>
    ''' PageHtml, SaveFolder, StartPage, CountText and LastUrl are the results of an Add.
    ''' cmdAdd_Click fills them just before hiding the form, and CleanUpVariables empties them
    ''' again.
    ''' </summary>
    Public PageHtml As String = String.Empty
    Public SaveFolder As String = String.Empty
    Public StartPage As String = String.Empty
    Public CountText As String = String.Empty
    ''' <summary>
    ''' Holds AddButton's normal back colour so it can be restored after the ready flash. Load seeds
    ''' it from CancelButton, and tmrReadyAnimation_Tick refreshes it from AddButton when it enables
    ''' the button.
    ''' </summary>
    Dim m_colorAddButtonBack As Color

#End Region

    ''' <summary>
    ''' The browser opens at the archive server URL from UrlHelper, going through Navigate2 so that
    ''' any configured proxy is applied from the very first page.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Navigate2(UrlHelper.GetArchiveServerCfgFile())
    End Sub

    ''' <summary>
    ''' Navigate by user multi-proxy server option 
    ''' </summary>
    ''' <param name="szUrlNavigate"></param>
    ''' <remarks></remarks>
    Private Sub Navigate(ByVal szUrlNavigate As String)
        ' The proxy setting is split on ':'. With four fields or more, the third and fourth are
        ' joined as "a:b" and Base64 encoded into a Basic Proxy-Authorization header. For example
        ' "host:8080:user:pass" sends "user:pass" encoded. With three fields or fewer, it does a
        ' plain navigate.
        Dim ProxyServer() As String = m_szProxyInUseAddress.Split(":"c)
        If ProxyServer.Length > 3 Then
            Dim szProxyAddress As String = ProxyServer(2) & ":" & ProxyServer(3)
            szProxyAddress = Convert.ToBase64String(System.Text.ASCIIEncoding.ASCII.GetBytes(szProxyAddress))
            ' The header string ends with CRLF CRLF, and it is passed as the additional-headers
            ' argument of WebBrowser.Navigate.
            Dim szHttpHeaderAuth As String = "Proxy-Authorization: Basic " & _
                            szProxyAddress & vbCrLf & vbCrLf

            MainBrowser.Navigate(szUrlNavigate, String.Empty, Nothing, szHttpHeaderAuth)
        Else
            MainBrowser.Navigate(szUrlNavigate)
        End If
    End Sub

    ''' <summary>
    ''' Every navigation in the form goes through here: the constructor, Add, Cancel, Home and Go.
    ''' </summary>
    Private Sub Navigate2(ByVal szUrlNavigate As String)
        ' An empty proxy setting, or one with at most three colon-separated fields, leaves the URL
        ' unchanged. With "host:port:user:pass" the URL goes behind "http://user:pass@host:port/".
        If m_szProxyInUseAddress <> String.Empty Then
            Dim ProxyServer() As String = m_szProxyInUseAddress.Split(":"c)
            If ProxyServer.Length > 3 Then
                ProxyServer(2) = HttpUtility.UrlEncode(ProxyServer(2))
                ProxyServer(3) = HttpUtility.UrlEncode(ProxyServer(3))

                MainBrowser.Navigate("http://" & ProxyServer(2) & ":" & ProxyServer(3) & "@" & ProxyServer(0) & ":" & ProxyServer(1) & "/" & szUrlNavigate.Replace("http://", String.Empty))
            Else
                MainBrowser.Navigate(szUrlNavigate)
            End If
        Else
            MainBrowser.Navigate(szUrlNavigate)
        End If
    End Sub

    ''' <summary>
    ''' Property for system overload createparams
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' The window class style is set to a fixed value rather than combined with the base
            ' bits, so whatever class style the base form supplied is replaced.
            cp.ClassStyle = &H208
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' The title shows the proxy mode. For manual and PAC modes, only the first two colon-separated
    ''' fields of the relevant address are shown. An address with no colon, or one that begins with
    ''' a colon, leaves the title unchanged.
    ''' </summary>
    Private Sub BrowserForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Select Case m_eProxyOption
            Case EProxyOption.Proxy_OFF
                Me.Text = "LanlezaES - Website Archiving Server " & UrlHelper.GetProgramVersion() & "  >> Direct to Internet"
            Case EProxyOption.Proxy_MANUAL
                If m_szProxyInUseAddress.IndexOf(":") > 0 Then
                    Dim ProxyServer() As String = m_szProxyInUseAddress.Split(":"c)
                    Me.Text = "LanlezaES - Website Archiving Server " & UrlHelper.GetProgramVersion() & "  >> Use Manual Proxy ( " & ProxyServer(0) & ":" & ProxyServer(1) & " )"
                End If
            Case EProxyOption.Proxy_PAC
                If m_szPrimaryProxyAddress.IndexOf(":") > 0 Then
                    Dim ProxyServer() As String = m_szPrimaryProxyAddress.Split(":"c)
                    Me.Text = "LanlezaES - Website Archiving Server " & UrlHelper.GetProgramVersion() & "  >> Use PAC Proxy ( " & ProxyServer(0) & ":" & ProxyServer(1) & " )"
                End If
        End Select

        ' This uses the same layout as BrowserForm_Resize with the toolbar hidden: the browser
        ' starts 5 pixels below the settings group and loses a 40-pixel margin from its height.
        MainBrowser.Top = SettingsGroup.Bottom + 5
        MainBrowser.Height = Me.Height - SettingsGroup.Height - StatusBar.Height - 40

        BrowserToolGroup.Visible = False
        BrowserToolCheck.Checked = False
        m_colorAddButtonBack = CancelButton.BackColor

        ' The form always opens in browse mode: no capture inputs are shown, and ReadyTimer is
        ' stopped.
        RenderMode(False)
    End Sub

    ''' <summary>
    ''' This switches between browse mode (advice label only) and capture mode (name and page-range
    ''' inputs). Entering capture mode starts ReadyTimer, which later enables the flashing Add
    ''' button.
    ''' </summary>
    Private Sub RenderMode(ByVal bCaptureMode As Boolean)

        AdviseLabel.Visible = Not bCaptureMode
        NameLabel.Visible = bCaptureMode
        NameBox.Visible = bCaptureMode
        PageStartCheck.Visible = bCaptureMode
        PageStartBox.Visible = bCaptureMode
        PageEndCheck.Visible = bCaptureMode
        PageEndBox.Visible = bCaptureMode


        If bCaptureMode = True Then
            ' Name and start page are pre-filled from the current URL through UrlHelper, and the
            ' address bar is synced to the URL being captured.
            NameBox.Text = UrlHelper.GetArchiveSiteName(MainBrowser.Url.OriginalString)
            PageStartBox.Text = UrlHelper.GetArchiveSitePattern(MainBrowser.Url.OriginalString)
            PageEndBox.Text = String.Empty
            AddressBox.Text = MainBrowser.Url.AbsoluteUri
        Else
            NameBox.Clear()
            PageStartBox.Clear()
            PageEndBox.Clear()
        End If

        ' Each page box is editable only while its checkbox is ticked. Otherwise it keeps the
        ' pre-filled value.
        PageStartBox.ReadOnly = Not PageStartCheck.Checked
        PageEndBox.ReadOnly = Not PageEndCheck.Checked

        If PageEndCheck.Checked = True Then
            PageEndBox.Text = String.Empty
        Else
            ' "To" is a placeholder meaning no end page. cmdAdd_Click compares it
            ' case-insensitively and skips the end-page checks when it sees it.
            PageEndBox.Text = "To"
        End If

        If bCaptureMode = True Then
            ReadyTimer.Start()
        Else
            ' Leaving capture mode restores the button colour and stops any flash in progress.
            ' AddButton.Enabled is not reset here; BrowserForm_Shown and wbMain_Navigating do
            ' that.
            AddButton.BackColor = m_colorAddButtonBack
            ReadyTimer.Stop()
        End If
        ' DoEvents lets the visibility changes paint before control returns.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Validation runs in order, and the first failure shows a message, focuses the offending box
    ''' and stops. Only when all checks pass does it capture the image, record the results, send the
    ''' browser back to the server URL and hide.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        ' Names that are blank or start with "Not Available" are refused.
        If NameBox.Text.Trim = String.Empty Or NameBox.Text.StartsWith("Not Available") Then
            MsgBox("Site Name...Invalid Input")
            NameBox.Focus()
            Exit Sub
        End If

        If Not IsNumeric(PageStartBox.Text) Then
            MsgBox("Start Page...Invalid Number")
            PageStartBox.Focus()
            Exit Sub
        End If

        If Convert.ToInt32(PageStartBox.Text) <= 0 Then
            MsgBox("Start Page...Invalid Number")
            PageStartBox.Focus()
            Exit Sub
        End If

        ' The end page is checked only when the box holds something other than the "To"
        ' placeholder.
        If PageEndBox.Text.ToLower.Trim <> "to" Then
            If Not IsNumeric(PageEndBox.Text) Then
                MsgBox("Page End....Invalid Number")
                PageEndBox.Focus()
                Exit Sub
            Else
                If Convert.ToInt32(PageEndBox.Text) <= 0 Then
                    MsgBox("Page End....Invalid Number")
                    PageEndBox.Focus()
                    Exit Sub
                End If
            End If
        End If

        ' IsNumeric("To") is False, so the ordering check runs only when a real end page was
        ' typed. For example, start 5 with end 3 is rejected, while start 5 with end 5 passes.
        If IsNumeric(PageStartBox.Text) AndAlso IsNumeric(PageEndBox.Text) Then
            If Convert.ToInt32(PageEndBox.Text) < Convert.ToInt32(PageStartBox.Text) Then
                MsgBox("Invalid Page End...must greater than Page Start")
                PageEndBox.Focus()
                Exit Sub
            End If
        End If

        ' Images go under the application folder in Capture\yyyyMMdd, one folder per day, which is
        ' created on first use.
        SaveFolder = Application.StartupPath & "\Capture\" & Now.ToString("yyyyMMdd")
        If Directory.Exists(SaveFolder) = False Then
            Directory.CreateDirectory(SaveFolder)
        End If

        ' SaveFolder is reused to hold the full file path, "<name>^<pattern>.gif", inside that
        ' day's folder.
        SaveFolder = SaveFolder & "\" & NameBox.Text.Trim & "^" & UrlHelper.GetArchiveSitePattern(MainBrowser.Url.OriginalString) & ".gif"

        ' The capture runs before anything else touches the browser. Capture2Image resizes and
        ' moves MainBrowser, and puts it back when done.
        Capture2Image(SaveFolder)

        ' The page counter is computed on the HTML-decoded, lower-cased body, and MatchCount is
        ' passed along with it.
        UrlHelper.GetArchivePageCounter(HttpUtility.HtmlDecode(MainBrowser.Document.Body.InnerHtml.ToLower), MatchCount)
        PageHtml = MainBrowser.Document.Body.InnerHtml
        StartPage = PageStartBox.Text.Trim
        CountText = PageEndBox.Text.Trim
        LastUrl = MainBrowser.Url.OriginalString

        ' The browser is sent home before hiding, so the next time the dialog is shown it starts
        ' from the server page.
        Navigate2(UrlHelper.GetArchiveServerCfgFile())

        ' Hide, not Close, keeps the form instance and its public result fields alive for whoever
        ' showed it.
        Me.Hide()
    End Sub


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        MainBrowser.Stop()
        CleanUpVariables()
        Try
            ' Navigation home is skipped when the browser is already at the server URL, with or
            ' without a trailing slash. Any exception here, for instance from a missing Url, is
            ' swallowed so that Hide still runs.
            If (MainBrowser.Url.OriginalString <> UrlHelper.GetArchiveServerCfgFile()) And _
                (MainBrowser.Url.OriginalString <> UrlHelper.GetArchiveServerCfgFile() & "/") Then
                Navigate2(UrlHelper.GetArchiveServerCfgFile())
            End If
        Catch ex As Exception

        End Try
        Me.Hide()
    End Sub

    ''' <summary>
    ''' This returns True only when a body with HTML exists and UrlHelper reports a page count above
    ''' zero. A missing document or body counts as False.
    ''' </summary>
    Private Function bGetArchivePageCounter() As Boolean
        Dim iPageCount As Integer
        If MainBrowser.Document IsNot Nothing AndAlso MainBrowser.Document.Body IsNot Nothing AndAlso MainBrowser.Document.Body.InnerHtml IsNot Nothing Then
            UrlHelper.GetArchivePageCounter(MainBrowser.Document.Body.InnerHtml.ToLower, iPageCount)
            If iPageCount > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' This is a polling loop. The timer is stopped at entry so ticks cannot overlap, and it is
    ''' restarted at the end unless capture mode was entered. An exception also leaves it stopped
    ''' until wbMain_DocumentCompleted enables it again.
    ''' </summary>
    Private Sub tmrMain_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PollTimer.Tick
        Try
            PollTimer.Stop()
            If MainBrowser.ReadyState = WebBrowserReadyState.Complete Then
                If MainBrowser.Document IsNot Nothing Then
                    If MainBrowser.Document.Body IsNot Nothing AndAlso MainBrowser.Document.Body.InnerHtml IsNot Nothing Then
                        ' On a fully loaded page, polling stops once the archive keyword is
                        ' present and a positive page count is found. Otherwise the form goes to
                        ' browse mode and keeps polling.
                        If MainBrowser.Document.Body.InnerHtml.ToLower.IndexOf(UrlHelper.GetArchivePageKeyword()) >= 0 Then
                            If bGetArchivePageCounter() = True Then
                                RenderMode(bCaptureMode:=True)
                                Exit Sub
                            Else
                                RenderMode(bCaptureMode:=False)
                            End If
                        Else
                            RenderMode(bCaptureMode:=False)
                        End If
                    End If
                End If
            Else
                If MainBrowser.Document IsNot Nothing Then
                    If MainBrowser.Document.Body IsNot Nothing AndAlso MainBrowser.Document.Body.InnerHtml IsNot Nothing Then
                        ' While the page is still loading, finding the keyword stops the download
                        ' early. If a page count is already available, capture mode starts without
                        ' waiting for completion.
                        If MainBrowser.Document.Body.InnerHtml.ToLower.IndexOf(UrlHelper.GetArchivePageKeyword()) >= 0 Then
                            MainBrowser.Stop()
                            If bGetArchivePageCounter() = True Then
                                RenderMode(bCaptureMode:=True)
                                Application.DoEvents()
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            PollTimer.Start()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The browser spans the width minus 15 pixels. When the toolbar is shown it sits below the
    ''' toolbar and also loses the toolbar's height; otherwise it sits below the settings group.
    ''' </summary>
    Private Sub BrowserForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        MainBrowser.Width = Me.Width - 15

        If BrowserToolCheck.Checked = True Then
            BrowserToolGroup.Visible = True
            MainBrowser.Top = BrowserToolGroup.Bottom + 5
            MainBrowser.Height = Me.Height - SettingsGroup.Height - StatusBar.Height - BrowserToolGroup.Height - 35
        Else
            BrowserToolGroup.Visible = False
            MainBrowser.Top = SettingsGroup.Bottom + 5
            MainBrowser.Height = Me.Height - SettingsGroup.Height - StatusBar.Height - 40
        End If
    End Sub

    ''' <summary>
    ''' This runs on every show. If a page-range checkbox was ticked, unticking it fires its
    ''' CheckedChanged handler, which resets that box's text. Add stays disabled until ReadyTimer
    ''' enables it.
    ''' </summary>
    Private Sub BrowserForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        AddButton.BackColor = m_colorAddButtonBack
        PageStartCheck.Checked = False
        PageEndCheck.Checked = False
        AddButton.Enabled = False
        CleanUpVariables()
    End Sub

    ''' <summary>
    ''' Resets the result fields to their "nothing added" state, with MatchCount at the -1 sentinel.
    ''' </summary>
    Private Sub CleanUpVariables()
        LastUrl = String.Empty
        MatchCount = -1
        PageHtml = String.Empty
        StartPage = String.Empty
        CountText = String.Empty
    End Sub

    Private Sub wbMain_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles MainBrowser.DocumentCompleted
        If e.Url.OriginalString.ToLower.IndexOf(UrlHelper.GetArchiveServerCfgFile().Replace("http://", String.Empty) & "/") >= 0 Or _
           e.Url.OriginalString.ToLower.IndexOf("/yelloes/view/") >= 0 Then
            PollTimer.Enabled = True
            SetStatus(String.Empty)
            Application.DoEvents()
        End If
    End Sub

    Private Sub wbMain_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles MainBrowser.Navigating
        ' A navigation into a sub-path of the server URL always returns the form to browse mode
        ' while Add is disabled. While Add is enabled, this happens only if a name is present.
        If AddButton.Enabled = False Then
            If e.Url.OriginalString.StartsWith(UrlHelper.GetArchiveServerCfgFile() & "/") Then
                'Cleaup Anchor Address Link only jump to view path
                SetStatus("Jump to Archived Image folder...")
                AddButton.Enabled = False
                RenderMode(bCaptureMode:=False)
            End If
        Else
            If NameBox.Text <> String.Empty Then
                If e.Url.OriginalString.StartsWith(UrlHelper.GetArchiveServerCfgFile() & "/") Then
                    SetStatus("Jump to Archived Image folder...")
                    AddButton.Enabled = False
                    RenderMode(bCaptureMode:=False)
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Change the StatusBar Text
    ''' </summary>
    ''' <param name="szText"></param>
    ''' <remarks></remarks>
    Public Sub SetStatus(ByVal szText As String)

        ' Calls from other threads are re-dispatched to the UI thread through Invoke, which runs
        ' this method again on that thread.
        If StatusBar.InvokeRequired Then
            Me.Invoke(New StatusTextSetter(AddressOf SetStatus), New Object() {szText})
        Else
            SyncLock SyncRoot
                ' Text is capped at 255 characters; for example, a 300-character message shows
                ' only its first 255.
                If szText.Length >= 255 Then
                    StatusMessage.Text = szText.Substring(0, 255)
                Else
                    StatusMessage.Text = szText
                End If
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Handles PageStartCheck. Ticking it empties the box for manual entry; unticking it restores
    ''' the start page derived from the current URL.
    ''' </summary>
    Private Sub PageStartCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageStartCheck.CheckedChanged
        PageStartBox.ReadOnly = Not PageStartCheck.Checked

        If PageStartCheck.Checked = True Then
            PageStartBox.Text = String.Empty
            PageStartBox.Focus()
        Else
            PageStartBox.Text = UrlHelper.GetArchiveSitePattern(MainBrowser.Url.OriginalString)
        End If
    End Sub

    ''' <summary>
    ''' Handles PageEndCheck. Ticking it empties the box; unticking it puts back the "To"
    ''' placeholder that means no end page.
    ''' </summary>
    Private Sub PageEndCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PageEndCheck.CheckedChanged
        PageEndBox.ReadOnly = Not PageEndCheck.Checked

        If PageEndCheck.Checked = True Then
            PageEndBox.Text = String.Empty
            PageEndBox.Focus()
        Else
            PageEndBox.Text = "To"
        End If
    End Sub

    ''' <summary>
    ''' Both page boxes share this digit-only filter. The two ranges are the top-row and keypad
    ''' digit keys. Every other key press, Back and Delete included, is suppressed. With MaxLength
    ''' 6, the highest value that can be typed is 999999.
    ''' </summary>
    Private Sub txtPageNumber_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PageEndBox.KeyDown, PageStartBox.KeyDown
        If e.KeyCode >= Keys.D0 And e.KeyCode <= Keys.D9 Then
            Exit Sub
        End If

        If e.KeyCode >= Keys.NumPad0 And e.KeyCode <= Keys.NumPad9 Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or _
           e.KeyCode = Keys.Home Or e.KeyCode = Keys.End Then
            Exit Sub
        End If

        e.SuppressKeyPress = True
    End Sub

    Private Sub tmrReadyAnimation_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadyTimer.Tick
        ' Static, so the flash count survives between ticks.
        Static iFlashCount As Integer
        ' The first tick, after the 2000 ms designer interval, enables Add and switches to 200 ms
        ' ticks. Toggling Enabled off and on restarts the timer with the new interval.
        If AddButton.Enabled = False Then
            AddButton.Enabled = True
            ReadyTimer.Enabled = False
            ReadyTimer.Interval = 200
            m_colorAddButtonBack = AddButton.BackColor
            iFlashCount = 0
            ReadyTimer.Enabled = True
        Else
            iFlashCount = iFlashCount + 1
            ' Odd ticks show yellow and even ticks restore the colour. The tenth tick is even, so
            ' the flash ends on the normal colour, and the interval returns to 2000 ms for the
            ' next capture.
            If iFlashCount Mod 2 = 1 Then
                AddButton.BackColor = Color.Yellow
            Else
                AddButton.BackColor = m_colorAddButtonBack
            End If

            If iFlashCount >= 10 Then
                ReadyTimer.Enabled = False
                ReadyTimer.Interval = 2000
            End If
        End If
    End Sub

    Private Sub ActivexEvent(ByVal sender As System.Object, ByRef pDisp As Object, ByRef URL As Object, ByRef Flags As Object, ByRef Cancel As System.Boolean)
    End Sub


    Private Sub cmdReLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click

        MainBrowser.Refresh()

    End Sub

    Private Sub chkBrowserTool_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowserToolCheck.CheckedChanged

        ' The Resize handler is reused for re-layout. It ignores its arguments, so passing Nothing
        ' is fine.
        BrowserForm_Resize(Nothing, Nothing)

    End Sub

    Private Sub cmdNavBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavBackButton.Click
        MainBrowser.GoBack()
    End Sub

    Private Sub cmdNavForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavForwardButton.Click
        MainBrowser.GoForward()
    End Sub

    Private Sub cmdUrlGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UrlGoButton.Click

        If AddressBox.Text.Trim <> String.Empty Then

            If AddressBox.Text.ToLower.StartsWith("http://") = False And AddressBox.Text.ToLower.StartsWith("https://") = False Then
                AddressBox.Text = "http://" & AddressBox.Text.Trim
            End If
            Navigate2(AddressBox.Text.Trim)
        End If

    End Sub

    Private Sub txtNavigateAddress_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AddressBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            cmdUrlGo_Click(Nothing, Nothing)
        End If
    End Sub


    Private Sub cmdUrlGoHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HomeButton.Click
        Navigate2(UrlHelper.GetArchiveServerCfgFile())
    End Sub

    ''' <summary>
    ''' The browser is moved to 0,0 and grown to the page's full scroll size plus two system
    ''' metrics, so the whole page is laid out. OleDraw then paints the control into a 32bpp bitmap
    ''' through a GDI+ device context, and the bitmap is saved to the given path. Any failure is
    ''' swallowed, leaving no new file. The browser then gets its place and size back.
    ''' </summary>
    Private Sub Capture2Image(ByVal szSaveToImageFileName As String)

        Dim g As Graphics
        Dim appUnknown As IntPtr
        Dim er As Rectangle
        Dim iScrollBarWidth As Integer
        Dim iScrollBarHeight As Integer
        Dim hDCTemp As IntPtr
        Dim objBuffer As Bitmap
        Dim rcBrowserBounds As Rectangle = MainBrowser.Bounds

        Try

            Dim t(3) As Integer
            ' Any existing file of the same name is removed first, so a failed capture never
            ' leaves an older image behind under that name.
            If File.Exists(szSaveToImageFileName) Then File.Delete(szSaveToImageFileName)

            iScrollBarWidth = GetSystemMetrics(2)
            iScrollBarHeight = GetSystemMetrics(10)

            MainBrowser.Left = 0
            MainBrowser.Top = 0
            MainBrowser.Width = MainBrowser.Document.Body.ScrollRectangle.Width + iScrollBarWidth
            MainBrowser.Height = MainBrowser.Document.Body.ScrollRectangle.Height + iScrollBarHeight

            ' The drawing bounds match the bitmap exactly: the body's full scroll width and
            ' height, without the metric padding.
            er = New Rectangle _
                (0, 0, MainBrowser.Document.Body.ScrollRectangle.Width, _
                 MainBrowser.Document.Body.ScrollRectangle.Height)
            objBuffer = New Bitmap _
                (MainBrowser.Document.Body.ScrollRectangle.Width, _
                 MainBrowser.Document.Body.ScrollRectangle.Height, _
                 System.Drawing.Imaging.PixelFormat.Format32bppArgb)

            g = Graphics.FromImage(objBuffer)
            hDCTemp = g.GetHdc()
            ' GetIUnknownForObject adds a reference to the ActiveX object, and the Release after
            ' OleDraw balances it.
            appUnknown = System.Runtime.InteropServices.Marshal.GetIUnknownForObject _
                (MainBrowser.ActiveXInstance)
            OleDraw(appUnknown, 1, CInt(hDCTemp), er)
            System.Runtime.InteropServices.Marshal.Release(appUnknown)
            ' The HDC must be released before the Graphics object is disposed and the bitmap
            ' saved, because the bitmap cannot be used while its device context is held.
            g.ReleaseHdc(hDCTemp)
            g.Dispose()
            objBuffer.Save(szSaveToImageFileName)

        Catch ex As Exception
        End Try
        If g IsNot Nothing Then g.Dispose()
        If objBuffer IsNot Nothing Then objBuffer.Dispose()
        MainBrowser.Bounds = rcBrowserBounds

    End Sub

    ''' <summary>
    ''' Signature that SetStatus uses to marshal itself onto the UI thread.
    ''' </summary>
    Private Delegate Sub StatusTextSetter(ByVal szText As String)

End Class
