' The main form of a business-listing extractor that holds its controls, worker threads, wait
' handles, lock objects and native API declarations as fields. Result grids have columns for
' listing, web-page, social and WHOIS details, and a separate grid tracks proxies with per-proxy
' success and fail counts. Field initializers such as the lock objects, ArrayList and list objects
' run before the constructor calls InitializeComponent, so they already exist when the designer
' code runs. The WithEvents controls stay Nothing until InitializeComponent assigns them.
Option Strict On

Imports System.Threading
Imports System.IO.File
Imports System.Web
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports YelloCore.modGlobal
Imports YelloCore.modMain
Imports YelloCore.modWININET

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields, and any later assignment to a field
    ''' moves its handlers to the new control, so the fields should not be reassigned outside
    ''' designer code.
    ''' </summary>
    Friend WithEvents txtDisplay As System.Windows.Forms.TextBox
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents stsMain As System.Windows.Forms.StatusStrip
    Friend WithEvents slbMain As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slbExtractMode As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdExport As System.Windows.Forms.Button
    Friend WithEvents cmdResetAll As System.Windows.Forms.Button
    Friend WithEvents dgvMain As System.Windows.Forms.DataGridView
    Friend WithEvents cmdOptions As System.Windows.Forms.Button
    Friend WithEvents txtYPIndexPageURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdKeywordsAdd As System.Windows.Forms.Button
    Friend WithEvents cmdKeywordsClear As System.Windows.Forms.Button
    Friend WithEvents lblYPIndexPageURL As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdLicense As System.Windows.Forms.Button
    Friend WithEvents cmdOpenExportFolder As System.Windows.Forms.Button
    Friend WithEvents colFirstIndexPage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tpgInfoView As System.Windows.Forms.TabPage
    Friend WithEvents tpgGridView As System.Windows.Forms.TabPage
    Friend WithEvents tpgProxyList As System.Windows.Forms.TabPage
    Friend WithEvents dgvProxyList As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtProxyOffline As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtProxyOnline As System.Windows.Forms.TextBox
    Friend WithEvents slbProxy As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents txtProxyTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdKeywordsFileAdd As System.Windows.Forms.Button
    Friend WithEvents dgvDisplay As System.Windows.Forms.DataGridView
    Friend WithEvents ofdRefillProxyList As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtProxyListFilePath As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdProxyListRefillProxies As System.Windows.Forms.Button
    Friend WithEvents cmdProxyListRemoveOffline As System.Windows.Forms.Button
    Friend WithEvents cmdProxyListUpdate As System.Windows.Forms.Button
    ''' <summary>
    ''' The status strip is split into several labels (main, extract mode, proxy and this one) so
    ''' each area's text can be updated without overwriting the others.
    ''' </summary>
    Friend WithEvents slbYPFreeRunner As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdProxyListRemoveSelectedProxy As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdProxyListProxyEasy As System.Windows.Forms.Button
    Friend WithEvents picCompare As System.Windows.Forms.PictureBox
    Friend WithEvents colId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUrlBase As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPageStart As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPageEnd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStartTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colExpectedRecords As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRecordsExtracted As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRecordsExtractedUnique As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTotalRecords As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIndexPage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLastUpdateTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBusinessName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFullAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStreetAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLocality As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colProvince As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPostalCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTelephone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFax As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMobile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEmail As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWebsite As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colYPLink As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDesc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCategories As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colServices As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPayment As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLanguages As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHours As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLatitude As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLongitude As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRating As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colReview As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUrlMap As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWebMobileFriendly As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUrlMobile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWebFlashBased As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWebTitle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWebMetaKeywords As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWebMetaDesc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUrlFacebook As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWhoIsWebsiteAvailable As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWhoIsResult As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWhoIsRegistrant As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWhoIsRegistrantContact As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUrlTwitter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdProxyListSetOffline As System.Windows.Forms.Button
    Friend WithEvents cmdProxyListResetStatus As System.Windows.Forms.Button
    Friend WithEvents tipMain As System.Windows.Forms.ToolTip
    Friend WithEvents cmdProxyListDelTempFiles As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboProxyListSetOffline As System.Windows.Forms.ComboBox
    Friend WithEvents lblProxyListSetOffline As System.Windows.Forms.Label
    ''' <summary>
    ''' The mixed casing of DataGridVIewTextBoxColumn compiles because Visual Basic names are
    ''' case-insensitive, so these proxy-grid columns share the type of the other grid columns.
    ''' </summary>
    Friend WithEvents colProxy As System.Windows.Forms.DataGridVIewTextBoxColumn
    Friend WithEvents colLastAccessWorker As System.Windows.Forms.DataGridVIewTextBoxColumn
    Friend WithEvents colLastAccessTime As System.Windows.Forms.DataGridVIewTextBoxColumn
    Friend WithEvents colSuccessCount As System.Windows.Forms.DataGridVIewTextBoxColumn
    Friend WithEvents colFailCount As System.Windows.Forms.DataGridVIewTextBoxColumn
    Friend WithEvents colSuccessRate As System.Windows.Forms.DataGridVIewTextBoxColumn
    Friend WithEvents colProxyStatus As System.Windows.Forms.DataGridVIewTextBoxColumn

    ''' <summary>
    ''' Each lock is a distinct Object instance, so SyncLock blocks on different locks never wait on
    ''' each other, while blocks on the same lock run one at a time. Sharing one object between
    ''' unrelated regions would serialise them.
    ''' </summary>
    Dim objLock1 As New Object
    Dim objLock2 As New Object
    Dim objLock3 As New Object
    Dim objLock4 As New Object
    Dim objLock5 As New Object

    ''' <summary>
    ''' The secondary forms start as Nothing and keep one reference each, so each dialog can be
    ''' reused instead of being created again.
    ''' </summary>
    Dim m_frmLicenseInstance As YelloCore.frmLicense
    Dim m_frmOptionsInstance As YelloCore.frmOptions
    Dim fSecondary As BribeNia.frmSecondary

    Dim fAddKeywordsFile As YelloCore.frmAddkeywordsFile
    Dim fTrialEdition As YelloCore.frmTrialEdition

    ''' <summary>
    ''' ArrayList is untyped, so items come back as Object and, under Option Strict On, need an
    ''' explicit cast before use.
    ''' </summary>
    Dim alItems As New ArrayList
    ''' <summary>
    ''' These lists are built with the form itself, so they exist before any control event can reach
    ''' them.
    ''' </summary>
    Dim oDataList As New clsDataList
    Dim oTaskList As New clsTaskList

    ''' <summary>
    ''' In Visual Basic the single As Thread applies to all four names, so each is typed Thread and
    ''' starts as Nothing.
    ''' </summary>
    Dim thdTask1, thdTask2, thdTask3, thdTask4 As Thread
    ''' <summary>
    ''' An array declared without bounds is Nothing until it is sized with ReDim or assigned, so
    ''' indexing it before then throws NullReferenceException.
    ''' </summary>
    Dim aryThreadYP() As Thread
    Dim thdExtra1, thdExtra2 As Thread

    ''' <summary>
    ''' The event array, result strings and statuses are declared as parallel arrays. An
    ''' AutoResetEvent releases one waiting thread per Set and then resets itself, so a waiter needs
    ''' one Set for each wait.
    ''' </summary>
    Dim areWorkerEvents() As AutoResetEvent
    Dim strWorkerResults() As String
    Dim stsWorkerStatus() As HTTPINET_STATUS

    Dim areRequest1 As AutoResetEvent
    ''' <summary>
    ''' The response strings start as String.Empty rather than Nothing, so reading one before any
    ''' reply arrives yields an empty string instead of a null reference.
    ''' </summary>
    Dim strResponse1 As String = String.Empty
    Dim stsResponse1 As HTTPINET_STATUS
    ''' <summary>
    ''' The second request has its own event, text and status, so two requests can be outstanding at
    ''' once without one overwriting the other's result.
    ''' </summary>
    Dim areRequest2 As AutoResetEvent
    Dim strResponse2 As String = String.Empty
    Dim stsResponse2 As HTTPINET_STATUS
    Dim objSyncLock As New Object
    Dim cdsMessage As COPYDATASTRUCT
    ''' <summary>
    ''' A Boolean field defaults to False anyway, so the initializer only makes the starting state
    ''' explicit.
    ''' </summary>
    Dim blnState As Boolean = False

#Region "Global Public Declare for API"
    ''' <summary>
    ''' A Declare statement marshals strings as ANSI by default, which matches the explicit ...A
    ''' aliases on FindWindow and InternetSetOption.
    ''' </summary>
    Private Declare Function GetParent Lib "user32" (ByVal p0 As Integer) As Integer
    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal p0 As Integer, ByRef p1 As Integer) As Integer
    Private Declare Function GetWindow Lib "user32" (ByVal p0 As Integer, ByVal p1 As Integer) As Integer
    Private Declare Function OpenProcess Lib "KERNEL32.dll" (ByVal p0 As Integer, ByVal p1 As Integer, ByVal p2 As Integer) As Integer
    Private Declare Function CloseHandle Lib "kernel32" (ByVal p0 As Integer) As Integer
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal p0 As String, ByVal p1 As String) As Integer
    ''' <summary>
    ''' The pointer arguments here are IntPtr, so their width follows the process bitness, unlike
    ''' the Integer parameters of the declarations above.
    ''' </summary>
    Private Declare Function InternetSetOption Lib "wininet.dll" Alias "InternetSetOptionA" (ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As IntPtr, ByVal p3 As Integer) As Boolean
    Private Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As IntPtr, ByVal uExitCode As Integer) As Integer
#End Region

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because it creates each
    ''' control and assigns it to its WithEvents field, which also connects the Handles clauses.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method and treat it as non-user code.
    ''' </summary>
    <DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base class releases the form's window handle and controls
        ' even if disposing the components container throws.
        Try
            ' components stays Nothing when the designer added no non-control components. Components are
            ' disposed only on an explicit Dispose call, never on the finalizer path where
            ' disposing is False.
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose gets the same disposing flag, so it also skips managed cleanup when
            ' called from the finalizer.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
