Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>A new install is in trial mode; no key can be made, so it stays there.</summary>
Public Class clsLicense
    Public m_eLicenseMode As ELicenseMode = ELicenseMode.Trial
    Public m_eAppEdition As EAppEdition = EAppEdition.Lite
    Public m_dtInternet As Date
    Public m_szMAC As String = GetMAC()

    ''' <summary>The PC id that a purchase names: a digest of the machine name and MAC.</summary>
    Public Function GeneratePcIdEnc() As String
        Using oSha As Security.Cryptography.SHA1 = Security.Cryptography.SHA1.Create()
            Dim aHash() As Byte = oSha.ComputeHash(Text.Encoding.UTF8.GetBytes(Environment.MachineName & m_szMAC))
            Return BitConverter.ToString(aHash, 0, 8).Replace("-", "")
        End Using
    End Function

    Private Shared Function GetMAC() As String
        For Each oNic As Net.NetworkInformation.NetworkInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            Dim szMac As String = oNic.GetPhysicalAddress().ToString
            If szMac <> String.Empty AndAlso szMac.Trim("0"c) <> String.Empty Then Return szMac
        Next
        Return "000000000000"
    End Function
End Class

Public Class clsNewVersion
    Public m_szAppEditionPrice0 As String = String.Empty
    Public m_szAppEditionPrice1 As String = String.Empty
    Public m_szAppEditionPrice2 As String = String.Empty
End Class

Public Class clsAppProfile
    Public Function GetPurchaseWeblink() As String
        Return "http://127.0.0.1/purchase"
    End Function

    Public Function GetAppTitle() As String
        If m_oLicense.m_eLicenseMode = ELicenseMode.ELM_TRIAL Then Return m_szAppProductName & FORMAT_LBL_TRIAL_VERSION_OF & m_szAppProductVersion
        Return m_szAppProductName & " " & m_szAppProductVersion
    End Function

    Public Function ExportColumns() As String()
        Return New String() {"BusinessName", "Address", "Suburb", "State", "PostCode", "Phone", "Fax", "Email", "Website", "Description", "Category", "Facebook", "Twitter"}
    End Function
End Class

''' <summary>Puts every proxy of the list back online with no counts.</summary>
Public Class clsProxyTools
    Public Sub Reset()
        SyncLock m_oSyncLockProxyInUseAddress
            For Each oItem As clsProxyListItem In m_dicProxyList.Values
                oItem.m_eProxyState = EProxyStatus.enumProxyStateOnline
                oItem.m_iSuccessCount = 0
                oItem.m_iFailCount = 0
            Next
        End SyncLock
    End Sub
End Class

Public Class clsUrlTools
    Public Function StripProxyBase(ByVal szUrl As String) As String
        Return StripProxy(szUrl)
    End Function

    Public Function StripProxyNext(ByVal szUrl As String) As String
        Return StripProxy(szUrl)
    End Function

    Public Function GetWindowName() As String
        Return m_szAppProductName
    End Function
End Class

Public Class clsProxyListItem
    Public m_szProxy As String
    Public m_eProxyState As EProxyStatus = EProxyStatus.enumProxyStateOnline
    Public m_iSuccessCount As Integer
    Public m_iFailCount As Integer

    Public Sub New(ByVal szProxy As String)
        m_szProxy = szProxy
    End Sub

    Public ReadOnly Property SuccessRate() As Double
        Get
            If m_iSuccessCount + m_iFailCount = 0 Then Return 0
            Return m_iSuccessCount / (m_iSuccessCount + m_iFailCount)
        End Get
    End Property
End Class

Public Class clsDataList
End Class

Public Class clsTaskList
End Class

Public Class frmSecondary
    Inherits Form
End Class

''' <summary>The texts of the help comparison dialog.</summary>
Friend NotInheritable Class InternalResources
    Public Const kstrAddKeywordsTitle As String = "Two ways to add keywords"
    Public Const kstrNumOfMatches As String = "Number of matches"
    Public Const kstrSearchSurrounding As String = "Search in"
    Public Const kstrSearchAlways As String = "Records at most"
    Public Const kstrSearchAndStopAt As String = "Search and stop at the page given"
    Public Const kstrSearchOnly As String = "Next pages"
End Class
