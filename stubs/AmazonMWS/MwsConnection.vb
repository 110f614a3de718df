' Stand-in for the Amazon MWS client libraries (MarketplaceWebService for feeds,
' MarketplaceWebServiceOrders for orders). Each call is the service's query protocol: a POST to
' the configured service URL with the action's parameters, signed with HmacSHA256 (signature
' version 2). A response's ToXML is the XML the service returned; an error response becomes the
' library's exception with the service's error code.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml

Namespace MarketplaceWebServiceOrders

    Friend Class MwsConnection
        Private ReadOnly m_AccessKey As String
        Private ReadOnly m_SecretKey As String
        Private ReadOnly m_UserAgent As String

        Public Sub New(ByVal AccessKey As String, ByVal SecretKey As String, ByVal ApplicationName As String, ByVal ApplicationVersion As String)
            m_AccessKey = AccessKey
            m_SecretKey = SecretKey
            m_UserAgent = ApplicationName & "/" & ApplicationVersion
        End Sub

        ''' <summary>RFC 3986 encoding, as the signature needs.</summary>
        Private Shared Function Encode(ByVal Value As String) As String
            Dim SB As New StringBuilder
            For Each B As Byte In Encoding.UTF8.GetBytes(Value)
                Dim C As Char = ChrW(B)
                If Char.IsLetterOrDigit(C) AndAlso B < 128 OrElse "-_.~".IndexOf(C) >= 0 Then SB.Append(C) Else SB.Append("%" & B.ToString("X2"))
            Next
            Return SB.ToString
        End Function

        ''' <summary>
        ''' Calls Action at ServiceURL + Path. Without a Body the parameters are the form body;
        ''' with one they go in the query string and the body is sent as it is.
        ''' </summary>
        Public Function Invoke(ByVal ServiceURL As String, ByVal Path As String, ByVal Version As String, ByVal Action As String, ByVal Parameters As SortedDictionary(Of String, String), Optional ByVal Body As Stream = Nothing, Optional ByVal ContentMD5 As String = Nothing) As String
            Dim Uri As New Uri(ServiceURL.TrimEnd("/"c) & Path)
            Parameters("Action") = Action
            Parameters("Version") = Version
            Parameters("AWSAccessKeyId") = m_AccessKey
            Parameters("Timestamp") = DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ss.fffZ")
            Parameters("SignatureVersion") = "2"
            Parameters("SignatureMethod") = "HmacSHA256"
            Dim Query As String = String.Join("&", Parameters.OrderBy(Function(P) P.Key, StringComparer.Ordinal).Select(Function(P) Encode(P.Key) & "=" & Encode(P.Value)))
            Dim ToSign As String = "POST" & vbLf & Uri.Host.ToLowerInvariant & If(Uri.IsDefaultPort, "", ":" & Uri.Port) & vbLf & If(Uri.AbsolutePath = "", "/", Uri.AbsolutePath) & vbLf & Query
            Using HMAC As New HMACSHA256(Encoding.UTF8.GetBytes(m_SecretKey))
                Query &= "&Signature=" & Encode(Convert.ToBase64String(HMAC.ComputeHash(Encoding.UTF8.GetBytes(ToSign))))
            End Using
            Dim Request As HttpWebRequest = CType(WebRequest.Create(If(Body Is Nothing, Uri.AbsoluteUri, Uri.AbsoluteUri & "?" & Query)), HttpWebRequest)
            Request.Method = "POST"
            Request.UserAgent = m_UserAgent
            Request.ContentType = If(Body Is Nothing, "application/x-www-form-urlencoded; charset=utf-8", "text/xml")
            If ContentMD5 IsNot Nothing Then Request.Headers("Content-MD5") = ContentMD5
            Using RequestStream As Stream = Request.GetRequestStream
                If Body Is Nothing Then
                    Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Query)
                    RequestStream.Write(Bytes, 0, Bytes.Length)
                Else
                    Body.CopyTo(RequestStream)
                End If
            End Using
            ' Each request is sent once, and an error response is thrown straight away, whereas
            ' the MWS client libraries retry server errors such as 500 and 503 with back-off
            ' before they give up.
            Try
                Using Response As WebResponse = Request.GetResponse, Reader As New StreamReader(Response.GetResponseStream)
                    Return Reader.ReadToEnd
                End Using
            Catch ex As WebException When ex.Response IsNot Nothing
                Dim Text As String
                Using Reader As New StreamReader(ex.Response.GetResponseStream)
                    Text = Reader.ReadToEnd
                End Using
                Dim Code As String = "", Message As String = ex.Message
                Try
                    Dim Doc As New XmlDocument
                    Doc.LoadXml(Text)
                    Code = If(Doc.SelectSingleNode("//*[local-name()='Error']/*[local-name()='Code']")?.InnerText, "")
                    Message = If(Doc.SelectSingleNode("//*[local-name()='Error']/*[local-name()='Message']")?.InnerText, Message)
                Catch XmlError As XmlException
                End Try
                Throw New MwsError(Code, Message, CType(ex.Response, HttpWebResponse).StatusCode, Text, ex)
            End Try
        End Function
    End Class

    Friend Class MwsError
        Inherits Exception
        Public ReadOnly ErrorCode As String
        Public ReadOnly StatusCode As HttpStatusCode
        Public ReadOnly XML As String

        Public Sub New(ByVal ErrorCode As String, ByVal Message As String, ByVal StatusCode As HttpStatusCode, ByVal XML As String, ByVal Inner As Exception)
            MyBase.New(Message, Inner)
            Me.ErrorCode = ErrorCode
            Me.StatusCode = StatusCode
            Me.XML = XML
        End Sub
    End Class

End Namespace
