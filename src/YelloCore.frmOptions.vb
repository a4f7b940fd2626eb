Namespace Global.YelloCore

    ''' <summary>
    ''' The settings dialog. OK sets m_bOkay, the record limit from its two options and the proxy
    ''' mode; the main window reads the rest of the controls after the dialog.
    ''' </summary>
    Public Class frmOptions
        Inherits Form
        Public m_bOkay As Boolean
        Public m_iTotalRecordsMax As Integer = -1
        Public lblExtractModeFast As New Label With {.AutoSize = True}, lblExtractModeDetail As New Label With {.AutoSize = True}
        Public optExtractModeFast As New RadioButton With {.Text = "Fast", .AutoSize = True}, optExtractModeDetail As New RadioButton With {.Text = "Detail", .AutoSize = True}
        Public chkWebsiteGenericExtract As New CheckBox With {.Text = "Crawl each business website"}
        Public chkIndexPageTextLog As New CheckBox With {.Text = "Log index pages as text"}
        Public chkIndexPageImageLog As New CheckBox With {.Text = "Keep index pages"}
        Public gpMaxConcurrentWorkers As New GroupBox With {.Text = "Workers", .Width = 280, .Height = 90}
        Public tbrPcPower As New TrackBar With {.Minimum = 0, .Maximum = 3, .Width = 250, .Location = New Point(10, 18)}
        Public lblWorkerProc0 As New Label, lblWorkerProc1 As New Label, lblWorkerProc2 As New Label, lblWorkerProc3 As New Label
        Public optExtractAllRecords As New RadioButton With {.Text = "Extract all records", .AutoSize = True}
        Public optTotalRecordsMax As New RadioButton With {.Text = "Records at most", .AutoSize = True}
        Public txtTotalRecordsMax As New TextBox With {.Width = 120}
        Public chkRemoveDupRecord As New CheckBox With {.Text = "Remove duplicate records"}
        Public chkLeadsSponsorAds As New CheckBox With {.Text = "Sponsor listings"}
        Public txtExportFolder As New TextBox, cboExportTo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Public cboCsvValueSeparator As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Public cboExportMultiItemsDelimitedChar As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Public chkCsvIncludeHeaders As New CheckBox With {.Text = "CSV with headers"}, chkCsvSafeMode As New CheckBox With {.Text = "CSV safe mode"}
        Public chklstExportFields As New CheckedListBox With {.Width = 260, .Height = 120, .CheckOnClick = True}
        Public txtFilterEmails As New TextBox With {.Multiline = True, .Height = 60}
        Public chkLeadsDetectMobileFriendly As New CheckBox With {.Text = "Detect mobile-friendly sites"}
        Public chkLeadsDetectFlashBased As New CheckBox With {.Text = "Detect Flash sites"}
        Public chkLeadsGetWebTitle As New CheckBox With {.Text = "Web title"}, chkLeadsGetWebMetaKeywords As New CheckBox With {.Text = "Meta keywords"}
        Public chkLeadsGetWebMetaDesc As New CheckBox With {.Text = "Meta description"}, chkLeadsWhoisInfoLookup As New CheckBox With {.Text = "Whois lookup"}
        Public optProxyNone As New RadioButton With {.Text = "No proxy"}, optProxyCustom As New RadioButton With {.Text = "One proxy"}, optProxyList As New RadioButton With {.Text = "Proxy list"}
        Public txtProxyCustIP As New TextBox, txtProxyCustPort As New TextBox, chkProxyCustLogin As New CheckBox With {.Text = "Proxy login"}
        Public txtProxyCustLoginId As New TextBox, txtProxyCustLoginPwd As New TextBox With {.UseSystemPasswordChar = True}
        Public txtProxyListPath As New TextBox, chkProxyListUpdateStatus As New CheckBox With {.Text = "Update proxy status"}
        Public chkProxyListLowProxyCountWarning As New CheckBox With {.Text = "Warn when few proxies are left"}
        Public chkProxyListNoIERunning As New CheckBox With {.Text = "No browser running"}
        Public chkEnableEmailNotify As New CheckBox With {.Text = "E-mail when done"}
        Public txtEmailSenderName As New TextBox, txtEmailSender As New TextBox, txtEmailRecipients As New TextBox, txtEmailSmtp As New TextBox
        Public txtEmailPort As New TextBox, txtEmailUsername As New TextBox, txtEmailPassword As New TextBox With {.UseSystemPasswordChar = True}
        Public chkEmailSSLEnabled As New CheckBox With {.Text = "SSL"}, txtEmailSubject As New TextBox, txtEmailBody As New TextBox With {.Multiline = True, .Height = 60}
        Public WithEvents cmdOK As New Button With {.Text = "OK"}
        Public cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Me.Text = "Settings"
            Me.ClientSize = New Size(620, 480)
            Me.StartPosition = FormStartPosition.CenterParent
            Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
            Dim pg = Function(szName As String)
                         Dim t As New TabPage(szName)
                         tabs.TabPages.Add(t)
                         Return FormLayout.Column(t)
                     End Function
            Dim p As FlowLayoutPanel = pg("Extraction")
            ' each choice of radio buttons stands in a panel of its own
            Dim pMode As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True}
            pMode.Controls.AddRange(New Control() {lblExtractModeFast, optExtractModeFast, lblExtractModeDetail, optExtractModeDetail})
            FormLayout.Add(p, "", pMode)
            For Each c As Control In New Control() {chkWebsiteGenericExtract, chkIndexPageTextLog, chkIndexPageImageLog}
                FormLayout.Add(p, "", c)
            Next
            Dim pRecords As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True}
            pRecords.Controls.AddRange(New Control() {optExtractAllRecords, optTotalRecordsMax, txtTotalRecordsMax})
            FormLayout.Add(p, "", pRecords)
            FormLayout.Add(p, "", chkRemoveDupRecord)
            FormLayout.Add(p, "", chkLeadsSponsorAds)
            gpMaxConcurrentWorkers.Controls.Add(tbrPcPower)
            Dim i As Integer = 0
            For Each l As Label In New Label() {lblWorkerProc0, lblWorkerProc1, lblWorkerProc2, lblWorkerProc3}
                l.AutoSize = True
                l.Location = New Point(14 + i * 78, 62)
                gpMaxConcurrentWorkers.Controls.Add(l)
                i += 1
            Next
            FormLayout.Add(p, "", gpMaxConcurrentWorkers)
            p = pg("Export")
            cboExportTo.Items.AddRange(New Object() {"CSV", "Excel", "Text"})
            cboCsvValueSeparator.Items.AddRange(New Object() {"Comma", "Semicolon", "Tab"})
            cboExportMultiItemsDelimitedChar.Items.AddRange(New Object() {";", ",", "|"})
            FormLayout.Add(p, "Export folder", txtExportFolder)
            FormLayout.Add(p, "Export to", cboExportTo)
            FormLayout.Add(p, "CSV value separator", cboCsvValueSeparator)
            FormLayout.Add(p, "Several items joined by", cboExportMultiItemsDelimitedChar)
            FormLayout.Add(p, "", chkCsvIncludeHeaders)
            FormLayout.Add(p, "", chkCsvSafeMode)
            FormLayout.Add(p, "Export fields", chklstExportFields)
            p = pg("Leads")
            FormLayout.Add(p, "E-mails never taken (separate with , or ;)", txtFilterEmails)
            For Each c As Control In New Control() {chkLeadsDetectMobileFriendly, chkLeadsDetectFlashBased, chkLeadsGetWebTitle, chkLeadsGetWebMetaKeywords, chkLeadsGetWebMetaDesc, chkLeadsWhoisInfoLookup}
                FormLayout.Add(p, "", c)
            Next
            p = pg("Proxy")
            For Each c As Control In New Control() {optProxyNone, optProxyCustom}
                FormLayout.Add(p, "", c)
            Next
            FormLayout.Add(p, "Proxy IP", txtProxyCustIP)
            FormLayout.Add(p, "Port", txtProxyCustPort)
            FormLayout.Add(p, "", chkProxyCustLogin)
            FormLayout.Add(p, "Login", txtProxyCustLoginId)
            FormLayout.Add(p, "Password", txtProxyCustLoginPwd)
            FormLayout.Add(p, "", optProxyList)
            FormLayout.Add(p, "Proxy list file", txtProxyListPath)
            For Each c As Control In New Control() {chkProxyListUpdateStatus, chkProxyListLowProxyCountWarning, chkProxyListNoIERunning}
                FormLayout.Add(p, "", c)
            Next
            p = pg("E-mail")
            FormLayout.Add(p, "", chkEnableEmailNotify)
            FormLayout.Add(p, "Sender name", txtEmailSenderName)
            FormLayout.Add(p, "Sender", txtEmailSender)
            FormLayout.Add(p, "Recipients", txtEmailRecipients)
            FormLayout.Add(p, "SMTP server", txtEmailSmtp)
            FormLayout.Add(p, "Port", txtEmailPort)
            FormLayout.Add(p, "User name", txtEmailUsername)
            FormLayout.Add(p, "Password", txtEmailPassword)
            FormLayout.Add(p, "", chkEmailSSLEnabled)
            FormLayout.Add(p, "Subject", txtEmailSubject)
            FormLayout.Add(p, "Body", txtEmailBody)
            Me.Controls.Add(tabs)
            FormLayout.Buttons(Me, cmdCancel, cmdOK)
            Me.AcceptButton = cmdOK
            Me.CancelButton = cmdCancel
        End Sub

        Public Sub SetExportMultiItemsDelimitedChar(ByVal iIndex As Integer)
            cboExportMultiItemsDelimitedChar.SelectedIndex = Math.Max(0, Math.Min(cboExportMultiItemsDelimitedChar.Items.Count - 1, iIndex))
            cboExportTo.SelectedIndex = m_eOptionExportFormat
            cboCsvValueSeparator.SelectedIndex = m_eExportCsvValueSeparator
        End Sub

        ''' <summary>Lists the export columns, those of the saved export fields checked (all when none is saved).</summary>
        Public Sub SetupExportColumns(ByVal aColumns() As String)
            chklstExportFields.Items.Clear()
            Dim aChecked() As String = m_szOptionExportFields.Split(","c)
            For Each szColumn As String In aColumns
                chklstExportFields.Items.Add(szColumn, m_szOptionExportFields = String.Empty OrElse Array.IndexOf(aChecked, szColumn) >= 0)
            Next
        End Sub

        ''' <summary>Shows the proxy mode and its current values.</summary>
        Public Sub UpdateProxyGUI(ByVal eOption As EProxyOption, ByVal bLoadValues As Boolean)
            optProxyNone.Checked = (eOption = EProxyOption.None)
            optProxyCustom.Checked = (eOption = EProxyOption.Custom)
            optProxyList.Checked = (eOption = EProxyOption.List)
            If bLoadValues Then
                txtProxyCustIP.Text = m_szProxyCustIP
                txtProxyCustPort.Text = m_szProxyCustPort
                chkProxyCustLogin.Checked = m_bProxyCustLogin
                txtProxyCustLoginId.Text = m_szProxyCustLoginId
                txtProxyCustLoginPwd.Text = m_szProxyCustLoginPwd
                txtProxyListPath.Text = m_szProxyListPath
                chkProxyListUpdateStatus.Checked = m_bProxyListUpdateStatus
                chkProxyListLowProxyCountWarning.Checked = m_bProxyListLowProxyCountWarning
                chkProxyListNoIERunning.Checked = m_bProxyListNoIERunning
            End If
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            If optTotalRecordsMax.Checked Then
                If Not IsNumeric(txtTotalRecordsMax.Text) OrElse CInt(txtTotalRecordsMax.Text) < 1 Then
                    MsgBox("Records at most...Invalid Number", MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If
                m_iTotalRecordsMax = CInt(txtTotalRecordsMax.Text)
            Else
                m_iTotalRecordsMax = -1
            End If
            If optProxyList.Checked Then
                m_eProxyOption = EProxyOption.List
            ElseIf optProxyCustom.Checked Then
                m_eProxyOption = EProxyOption.Custom
            Else
                m_eProxyOption = EProxyOption.None
            End If
            m_bOkay = True
            Me.DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
