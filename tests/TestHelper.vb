Imports System.Net
Imports System.Reflection
Imports System.Threading

<Assembly: Apartment(ApartmentState.STA)>

''' <summary>Reaches the main window's private members the way its own handlers call them.</summary>
Friend Module Reach
    Private Const ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Function CallPrivate(ByVal o As Object, ByVal szName As String, ByVal ParamArray aArgs() As Object) As Object
        Return o.GetType().GetMethod(szName, ANY).Invoke(o, aArgs)
    End Function

    Public Function GetPrivate(ByVal o As Object, ByVal szName As String) As Object
        Return o.GetType().GetField(szName, ANY).GetValue(o)
    End Function

    Public Sub SetPrivate(ByVal o As Object, ByVal szName As String, ByVal oValue As Object)
        o.GetType().GetField(szName, ANY).SetValue(o, oValue)
    End Sub

    ''' <summary>A main window after its Load, as the program starts it, without the dialogs of Shown.</summary>
    Public Function LoadedMainWindow() As frmMain
        Dim f As New frmMain
        CallPrivate(f, "OnLoad", EventArgs.Empty)
        Return f
    End Function

    Public ReadOnly Property StartupFile(ByVal szName As String) As String
        Get
            Return Application.StartupPath & szName
        End Get
    End Property

    ''' <summary>
    ''' Runs szAction on the first open form that fits, from a timer of the UI thread, so that a
    ''' modal dialog opened by the code under test can be answered.
    ''' </summary>
    Public Function Answer(ByVal fits As Func(Of Form, Boolean), ByVal action As Action(Of Form)) As System.Windows.Forms.Timer
        Dim t As New System.Windows.Forms.Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso fits(f) Then
                                       t.Stop()
                                       action(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>The text of a message box: every text field of the dialog.</summary>
    Public Function MessageText(ByVal d As Form) As String
        Dim szText As String = d.Text
        For Each oField As FieldInfo In d.GetType().GetFields(ANY)
            If oField.FieldType Is GetType(String) Then szText &= " " & CStr(oField.GetValue(d))
        Next
        Return szText
    End Function

    ''' <summary>Runs the window's Shown as the program does: the chooser is answered with the edition given (Lite by default), and a message box is closed and its text returned.</summary>
    Public Function ShownChoosingEdition(ByVal f As frmMain, Optional ByVal eEdition As EAppEdition = EAppEdition.Lite) As String
        Dim szMessage As String = Nothing
        Dim tMessage As System.Windows.Forms.Timer = Answer(Function(m) m IsNot f AndAlso Not TypeOf m Is YelloCore.frmTrialEdition,
                                                            Sub(m)
                                                                szMessage = MessageText(m)
                                                                m.Close()
                                                            End Sub)
        Answer(Function(d) TypeOf d Is YelloCore.frmTrialEdition, Sub(d) CallPrivate(CType(d, YelloCore.frmTrialEdition).dgvEdition, "OnCellClick", New DataGridViewCellEventArgs(eEdition, 0)))
        CallPrivate(f, "OnShown", EventArgs.Empty)
        tMessage.Stop()
        Return szMessage
    End Function

    Public Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal iSeconds As Integer)
        Dim dtEnd As Date = Now.AddSeconds(iSeconds)
        While Not condition() AndAlso Now < dtEnd
            Application.DoEvents()
            Thread.Sleep(50)
        End While
    End Sub
End Module

''' <summary>Serves fixed pages on 127.0.0.1 for the runner's tests.</summary>
Friend Class LocalSite
    Implements IDisposable
    Private ReadOnly m_oListener As New HttpListener
    Private ReadOnly m_dicPages As New Dictionary(Of String, String)
    Public ReadOnly Root As String

    Public Sub New()
        Dim oProbe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        oProbe.Start()
        Dim iPort As Integer = CType(oProbe.LocalEndpoint, IPEndPoint).Port
        oProbe.Stop()
        Root = "http://127.0.0.1:" & iPort
        m_oListener.Prefixes.Add(Root & "/")
        m_oListener.Start()
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub Add(ByVal szPath As String, ByVal szHtml As String)
        m_dicPages(szPath) = szHtml
    End Sub

    Private Sub Serve()
        While m_oListener.IsListening
            Try
                Dim c As HttpListenerContext = m_oListener.GetContext()
                Dim szHtml As String = Nothing
                If Not m_dicPages.TryGetValue(c.Request.Url.PathAndQuery, szHtml) Then
                    c.Response.StatusCode = 404
                    szHtml = "not found"
                End If
                Dim aBytes() As Byte = Text.Encoding.UTF8.GetBytes(szHtml)
                c.Response.ContentType = "text/html; charset=utf-8"
                c.Response.OutputStream.Write(aBytes, 0, aBytes.Length)
                c.Response.Close()
            Catch ex As Exception
            End Try
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oListener.Close()
    End Sub
End Class
