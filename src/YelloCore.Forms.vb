Namespace Global.YelloCore

    ''' <summary>One extraction saved in the cache, restored into the status grid.</summary>
    Public Class clsExtraction
        Public m_iId As Integer
        Public m_eState As EKeywordsScrapeState
        Public m_szUrlBase As String = String.Empty
        Public m_szName As String = String.Empty
        Public m_szPageStart As String = String.Empty
        Public m_szPageEnd As String = String.Empty
        Public m_dtStart As Date
        Public m_iRecordsExpected As Integer
        Public m_iRecordsExtracted As Integer
        Public m_iRecordsExtractedUnique As Integer
        Public m_szUrlNext As String = String.Empty

        Public Sub CopyTo(ByVal oTarget As clsExtraction)
            oTarget.m_iId = m_iId : oTarget.m_eState = m_eState : oTarget.m_szUrlBase = m_szUrlBase : oTarget.m_szName = m_szName
            oTarget.m_szPageStart = m_szPageStart : oTarget.m_szPageEnd = m_szPageEnd : oTarget.m_dtStart = m_dtStart
            oTarget.m_iRecordsExpected = m_iRecordsExpected : oTarget.m_iRecordsExtracted = m_iRecordsExtracted
            oTarget.m_iRecordsExtractedUnique = m_iRecordsExtractedUnique : oTarget.m_szUrlNext = m_szUrlNext
        End Sub
    End Class

    Public Class frmAddkeywordsFile
        Inherits Form
    End Class

    ''' <summary>Lays controls out one under another, each with its label.</summary>
    Friend Class FormLayout
        Public Shared Function Column(ByVal oParent As Control) As FlowLayoutPanel
            Dim p As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = True, .AutoScroll = True, .Padding = New Padding(6)}
            oParent.Controls.Add(p)
            Return p
        End Function

        Public Shared Function Add(Of T As Control)(ByVal oPanel As FlowLayoutPanel, ByVal szLabel As String, ByVal oControl As T) As T
            If szLabel <> String.Empty Then oPanel.Controls.Add(New Label With {.Text = szLabel, .AutoSize = True, .Margin = New Padding(3, 6, 3, 0)})
            If TypeOf oControl Is TextBox OrElse TypeOf oControl Is ComboBox Then oControl.Width = 260
            If TypeOf oControl Is CheckBox OrElse TypeOf oControl Is RadioButton OrElse TypeOf oControl Is Label Then oControl.AutoSize = True
            oPanel.Controls.Add(oControl)
            Return oControl
        End Function

        Public Shared Function Buttons(ByVal oForm As Form, ByVal ParamArray aButtons() As Button) As FlowLayoutPanel
            Dim p As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft}
            p.Controls.AddRange(aButtons)
            oForm.Controls.Add(p)
            Return p
        End Function
    End Class

    ''' <summary>
    ''' Shows the PC id and MAC that a purchase names. A key is checked by the licence server,
    ''' which refuses every key here: no key can be made.
    ''' </summary>
    Public Class frmLicense
        Inherits Form
        Public txtPcId As New TextBox With {.ReadOnly = True}
        Public txtMAC As New TextBox With {.ReadOnly = True}
        Public txtLicenseDesc As New TextBox With {.ReadOnly = True, .Multiline = True, .Height = 60}
        Public txtLicenseKey As New TextBox
        Public WithEvents cmdInstallKey As New Button With {.Text = "Install key", .AutoSize = True}
        Public WithEvents cmdLicDelete As New Button With {.Text = "Delete key", .AutoSize = True}
        Public cmdClose As New Button With {.Text = "Close", .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Me.Text = "Licence"
            Me.ClientSize = New Size(320, 330)
            Me.StartPosition = FormStartPosition.CenterParent
            Dim p As FlowLayoutPanel = FormLayout.Column(Me)
            FormLayout.Add(p, "PC id", txtPcId)
            FormLayout.Add(p, "MAC", txtMAC)
            FormLayout.Add(p, "Licence", txtLicenseDesc)
            FormLayout.Add(p, "Licence key", txtLicenseKey)
            FormLayout.Buttons(Me, cmdClose, cmdLicDelete, cmdInstallKey).BringToFront()
            p.BringToFront()
            Me.CancelButton = cmdClose
        End Sub

        Public Sub SetPcId(ByVal szPcId As String)
            txtPcId.Text = szPcId
        End Sub

        Public Sub SetMAC(ByVal szMAC As String)
            txtMAC.Text = szMAC
        End Sub

        Public Sub SyncToPeriodicLicense()
            txtLicenseDesc.Text = "Periodic licence until " & Global.BribeNia.m_oLicense.m_dtInternet.ToShortDateString
        End Sub

        Private Sub cmdInstallKey_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInstallKey.Click
            MsgBox("The licence key is not valid for this PC.", MsgBoxStyle.Exclamation, Me.Text)
        End Sub

        Private Sub cmdLicDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLicDelete.Click
            txtLicenseKey.Clear()
        End Sub
    End Class

    ''' <summary>The trial edition chooser: a click on an edition column, the pre-licence row, or Exit.</summary>
    Public Class frmTrialEdition
        Inherits Form
        Public WithEvents dgvEdition As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .ReadOnly = True, .RowHeadersWidth = 200, .SelectionMode = DataGridViewSelectionMode.CellSelect}
        Public WithEvents cmdExit As New Button With {.Text = "Exit"}
        Public m_bExit As Boolean
        Public m_eTrialEdition As EAppEdition

        Public Sub New()
            Me.Text = "Choose the edition to try"
            Me.ClientSize = New Size(620, 260)
            Me.StartPosition = FormStartPosition.CenterScreen
            dgvEdition.Columns.Add("colLite", EAppEdition.Lite.ToString)
            dgvEdition.Columns.Add("colPro", EAppEdition.Pro.ToString)
            dgvEdition.Columns(0).Width = 200
            dgvEdition.Columns(1).Width = 200
            Me.Controls.Add(dgvEdition)
            FormLayout.Buttons(Me, cmdExit)
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            m_bExit = True
            MyBase.OnShown(e)
        End Sub

        Private Sub dgvEdition_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvEdition.CellClick
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            m_bExit = False
            If CStr(dgvEdition.Rows(e.RowIndex).Cells(e.ColumnIndex).Value & "") = FILE_EDITION_PRELICENCE Then
                m_eTrialEdition = CType(ELicenseMode.ELM_PRE_LICENSE, EAppEdition)
            Else
                m_eTrialEdition = CType(e.ColumnIndex, EAppEdition)
            End If
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExit.Click
            m_bExit = True
            Me.DialogResult = DialogResult.Cancel
        End Sub
    End Class

End Namespace
