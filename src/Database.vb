Imports System.IO
Imports LanlezaCore.modGlobal

''' <summary>
''' The program's database: the keyword queue and the output records, a DataSet kept in an XML
''' file (Database.xml beside the program; the empty one is embedded).
''' </summary>
Public Class clsYTFreeDB
    Private Const STATE_WAITING As Integer = 0
    Private Const STATE_TAKEN As Integer = 1
    Private Const STATE_DONE As Integer = 2
    Private m_szPath As String
    Private m_oData As DataSet
    Private ReadOnly m_oLock As New Object

    Public Sub New(ByVal szPath As String)
        CompactDatabase(szPath)
    End Sub

    Private ReadOnly Property Keywords() As DataTable
        Get
            Return m_oData.Tables("Keywords")
        End Get
    End Property

    Private ReadOnly Property Output() As DataTable
        Get
            Return m_oData.Tables("Output")
        End Get
    End Property

    ''' <summary>Opens the database file again, as it is on disk.</summary>
    Public Sub CompactDatabase(ByVal szPath As String)
        SyncLock m_oLock
            m_szPath = szPath
            m_oData = New DataSet("Database")
            m_oData.ReadXml(szPath, XmlReadMode.ReadSchema)
        End SyncLock
    End Sub

    Public Sub Close()
        SyncLock m_oLock
            m_oData.WriteXml(m_szPath, XmlWriteMode.WriteSchema)
        End SyncLock
    End Sub

    ''' <summary>An empty location was saved as the placeholder that _Save_Record gives it.</summary>
    Public Function IsExtracted(ByVal szKeyword As String, ByVal szLocation As String) As Boolean
        If szLocation = String.Empty Then szLocation = FORMAT_NOT_AVAILABLE
        SyncLock m_oLock
            For Each oRow As DataRow In Output.Rows
                If CStr(oRow("SearchKeyword")) = szKeyword AndAlso CStr(oRow("SearchLocation")) = szLocation Then Return True
            Next
        End SyncLock
        Return False
    End Function

    Public Sub AddKeywordItems(ByVal alItems As ArrayList)
        SyncLock m_oLock
            For Each oItem As clsKeywordItem In alItems
                Keywords.Rows.Add(Keywords.Rows.Count + 1, oItem.Keywords, oItem.SearchKeyword, oItem.SearchLocation, oItem.WebsiteURL, STATE_WAITING)
            Next
        End SyncLock
    End Sub

    ''' <summary>Takes the next waiting item; says when all are done or the rest are being worked on.</summary>
    Public Function GetNextKeywordItem(ByVal oItem As clsKeywordItem) As ErrorCode
        SyncLock m_oLock
            Dim bInProcess As Boolean = False
            For Each oRow As DataRow In Keywords.Rows
                Select Case CInt(oRow("State"))
                    Case STATE_WAITING
                        oRow("State") = STATE_TAKEN
                        oItem.ItemId = CInt(oRow("Id"))
                        oItem.Keywords = CStr(oRow("Keywords"))
                        oItem.SearchKeyword = CStr(oRow("SearchKeyword"))
                        oItem.SearchLocation = CStr(oRow("SearchLocation"))
                        oItem.WebsiteURL = CStr(oRow("WebsiteURL"))
                        Return ErrorCode.SUCCESS
                    Case STATE_TAKEN
                        bInProcess = True
                End Select
            Next
            Return If(bInProcess, ErrorCode.KEYWORDS_NEXTITEM_ALREADY_IN_PROCESSING, ErrorCode.KEYWORDS_SCRAPE_COMPLETE)
        End SyncLock
    End Function

    Private Sub SetKeywordState(ByVal iId As Integer, ByVal iState As Integer)
        For Each oRow As DataRow In Keywords.Select("Id = " & iId)
            oRow("State") = iState
        Next
    End Sub

    Public Sub ResetNextKeywordItem(ByVal oItem As clsKeywordItem)
        SyncLock m_oLock
            SetKeywordState(oItem.ItemId, STATE_WAITING)
        End SyncLock
    End Sub

    ''' <summary>Stores the record and gives back the id, date, keyword and location it stored.</summary>
    Public Function InsertOutputRecord(ByVal oItem As clsKeywordItem, ByRef szId As String, ByRef szDate As String, ByRef szKeyword As String, ByRef szLocation As String) As ErrorCode
        Try
            SyncLock m_oLock
                szId = CStr(Output.Rows.Count + 1)
                szDate = Now.ToString("yyyy-MM-dd HH:mm:ss")
                szKeyword = oItem.SearchKeyword
                szLocation = oItem.SearchLocation
                With oItem
                    Output.Rows.Add(szId, szDate, szKeyword, szLocation, .BusinessName, .Description, .Address, .WebsiteURL, .Email, .Email2, .Email3, _
                                    .WebsitePhone, .Phone2, .Phone3, .FacebookURL, .TwitterURL, .ContactPageURL, .MobileURL)
                End With
                SetKeywordState(oItem.ItemId, STATE_DONE)
                m_oData.WriteXml(m_szPath, XmlWriteMode.WriteSchema)
            End SyncLock
            Return ErrorCode.SUCCESS
        Catch ex As Exception
            Return ErrorCode.FAILURE
        End Try
    End Function

    Public Function GetTempOutputRecordCount(ByVal bUnique As Boolean, ByRef iCount As Integer) As ErrorCode
        SyncLock m_oLock
            iCount = Output.Rows.Count
        End SyncLock
        Return ErrorCode.SUCCESS
    End Function
End Class

''' <summary>Reads the keyword items that the user prepares in Keywords.txt.</summary>
Public Class clsYTFreeRunner
    Private m_oDatabase As clsYTFreeDB

    Public Sub New(ByVal oDatabase As clsYTFreeDB)
        m_oDatabase = oDatabase
    End Sub

    ''' <summary>One item a line: keyword, TAB, location, and optionally TAB and website.</summary>
    Public Function LoadAllKeywordItemsNotExtracted(ByVal alItems As ArrayList) As ErrorCode
        Dim szPath As String = Application.StartupPath & PATH_KEYWORDS_FILE
        If Not File.Exists(szPath) Then Return ErrorCode.FAILURE
        For Each szLine As String In File.ReadAllLines(szPath)
            Dim aFields() As String = szLine.Split(ControlChars.Tab)
            If aFields(0).Trim = String.Empty Then Continue For
            Dim oItem As New clsKeywordItem
            oItem.SearchKeyword = aFields(0).Trim
            If aFields.Length > 1 Then oItem.SearchLocation = aFields(1).Trim
            If aFields.Length > 2 Then oItem.WebsiteURL = aFields(2).Trim
            oItem.Keywords = (oItem.SearchKeyword & " " & oItem.SearchLocation).Trim
            If Not m_oDatabase.IsExtracted(oItem.SearchKeyword, oItem.SearchLocation) Then alItems.Add(oItem)
        Next
        Return ErrorCode.SUCCESS
    End Function
End Class
