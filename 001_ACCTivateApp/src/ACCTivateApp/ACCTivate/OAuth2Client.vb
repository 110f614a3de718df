Imports System.Net
Imports System.Threading.Tasks

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' OAuth 2.0 client for a service that publishes a discovery document: signs the user in through
''' the browser with an authorization code sent back to a listener on this machine, refreshes and
''' revokes tokens. A failed call returns False and leaves ErrorMessage (and the error reply in
''' ErrorJson when there is one).
''' </summary>
Public Class OAuth2Client
    Private ReadOnly m_ClientID As String
    Private ReadOnly m_ClientSecret As String
    Private ReadOnly m_DiscoveryURL As String
    Private m_Listener As HttpListener

    Public Property AccessToken As String
    Public Property RefreshToken As String
    ''' <summary>
    ''' The company the user chose at sign-in (the callback's realmId).
    ''' </summary>
    Public Property RealmID As String
    Public Property ErrorMessage As String
    Public Property ErrorJson As JsonParser

    Public Sub New(ClientID As String, ClientSecret As String, DiscoveryURL As String)
        m_ClientID = ClientID
        m_ClientSecret = ClientSecret
        m_DiscoveryURL = DiscoveryURL
    End Sub

    Private Function Discovery(Name As String) As String
        Return New JsonParser(New XmlRpc().GetRequestReturnString(m_DiscoveryURL)).GetValue("/root/" & Name)
    End Function

    ''' <summary>
    ''' Opens the browser at the sign-in page and waits for the redirect to a listener on
    ''' 127.0.0.1, then trades the code for tokens.
    ''' </summary>
    Public Async Function StartAuthorizationAsync(Scope As String) As Task(Of Boolean)
        ErrorMessage = ""
        Dim AuthorizationEndpoint As String = Await Task.Run(Function() Discovery("authorization_endpoint"))
        Dim Port As Integer
        Dim Probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Port = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()
        Dim RedirectURI As String = $"http://127.0.0.1:{Port}/"
        Dim State As String = Guid.NewGuid.ToString("N")
        m_Listener = New HttpListener()
        m_Listener.Prefixes.Add(RedirectURI)
        m_Listener.Start()
        Process.Start($"{AuthorizationEndpoint}?client_id={Uri.EscapeDataString(m_ClientID)}&response_type=code&scope={Uri.EscapeDataString(Scope)}&redirect_uri={Uri.EscapeDataString(RedirectURI)}&state={State}")
        Dim Context As HttpListenerContext
        Try
            Context = Await m_Listener.GetContextAsync()
        Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException
            ErrorMessage = ""
            Return False
        End Try
        Dim Query = Context.Request.QueryString
        Dim Page As Byte() = Text.Encoding.UTF8.GetBytes("<html><body>You may close this window.</body></html>")
        Context.Response.OutputStream.Write(Page, 0, Page.Length)
        Context.Response.Close()
        CancelListener()
        If Query("error") IsNot Nothing Then
            ErrorMessage = "OAuth authorization error: " & Query("error")
            Return False
        End If
        If Query("state") <> State Then
            ErrorMessage = "OAuth authorization error: state mismatch"
            Return False
        End If
        RealmID = Query("realmId")
        Return Await RequestTokenAsync($"grant_type=authorization_code&code={Uri.EscapeDataString(Query("code"))}&redirect_uri={Uri.EscapeDataString(RedirectURI)}")
    End Function

    Public Function RefreshAccessTokenAsync(Token As String) As Task(Of Boolean)
        Return RequestTokenAsync("grant_type=refresh_token&refresh_token=" & Uri.EscapeDataString(Token))
    End Function

    Public Function Revoke(Token As String) As Task(Of Boolean)
        Return Task.Run(Function()
                            Dim Status As Integer
                            Dim Reply As String = New XmlRpc().PostRequestReturnString(Discovery("revocation_endpoint"), JsonParser.ToJson(New Dictionary(Of String, Object) From {{"token", Token}}), "", "", False, "application/json", AuthHeaders(), "", "", True, Status)
                            Return Answered(Reply, Status)
                        End Function)
    End Function

    ''' <summary>
    ''' Stops waiting for the sign-in redirect.
    ''' </summary>
    Public Sub CancelListener()
        If m_Listener IsNot Nothing Then
            m_Listener.Close()
            m_Listener = Nothing
        End If
    End Sub

    Private Function RequestTokenAsync(Body As String) As Task(Of Boolean)
        Return Task.Run(Function()
                            Dim Status As Integer
                            Dim Reply As String = New XmlRpc().PostRequestReturnString(Discovery("token_endpoint"), Body, "", "", False, "application/x-www-form-urlencoded", AuthHeaders(), "", "", True, Status)
                            If Not Answered(Reply, Status) Then Return False
                            Dim Parser As New JsonParser(Reply)
                            AccessToken = Parser.GetValue("/root/access_token")
                            RefreshToken = Parser.GetValue("/root/refresh_token")
                            Return True
                        End Function)
    End Function

    Private Function AuthHeaders() As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {"Authorization", "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(m_ClientID & ":" & m_ClientSecret))},
            {"Accept", "application/json"}}
    End Function

    ''' <summary>
    ''' True on HTTP 200; else ErrorMessage is "HTTP " and the status, and ErrorJson the reply.
    ''' </summary>
    Private Function Answered(Reply As String, Status As Integer) As Boolean
        If Status = 200 Then Return True
        ErrorMessage = "HTTP " & Status
        ErrorJson = If(String.IsNullOrEmpty(Reply), Nothing, New JsonParser(Reply))
        Return False
    End Function
End Class
End Namespace
