' Builds XML-RPC method calls from .NET values, sends them and other bodies over HTTP, and turns
' the XML that comes back into values or plain XML. Request and FormatValue write methodCall text.
' ParseValue, ParseArray and ParseStruct read typed values back, and SimplifyResult rewrites a
' methodResponse into element-per-member XML. Every GET, POST and PUT wrapper goes through
' PerformRequest, which starts an asynchronous request and blocks on a private monitor until the
' completion callback, a timeout abort or Cancel wakes it. The shared NewXPathDocument and
' NewXmlDocument helpers parse response strings and reject anything that is not a single root
' element.
Imports System.IO
Imports System.Collections
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization


Namespace ACCTivateApp.ACCTivate

Public Class XmlRpc
    ''' <summary>
    ''' Empty class whose only instance serves as the monitor that PerformRequest waits on and that
    ''' AsyncComplete and Cancel pulse.
    ''' </summary>
    Private Class MonClass
    End Class
    Private MonObject As MonClass = New MonClass
    ''' <summary>
    ''' Set only by Cancel and never cleared, so after one Cancel every later PerformRequest on this
    ''' instance throws at entry.
    ''' </summary>
    Private Canceled As Boolean
    Private Completed As Boolean
    ''' <summary>
    ''' Cancel does not take the instance lock that PerformRequest holds, so another thread can call
    ''' it while a request is blocked. Setting the flag before pulsing lets the woken wait loop see
    ''' it and abort.
    ''' </summary>
    Public Sub Cancel()
        Canceled = True
        SyncLock MonObject
            Monitor.Pulse(MonObject)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Each member's name maps to the text of its value node, not to a ParseValue result. For
    ''' example, a member holding an int 4 is stored as the string "4", and a nested struct becomes
    ''' its concatenated text. Members that lack a name or a value are skipped, and a repeated name
    ''' keeps the last value.
    ''' </summary>
    Private Shared Function ParseStruct(ByVal Navigator As XPathNavigator) As Hashtable
        Dim Result As New Hashtable
        Dim Members As XPathNodeIterator
        Dim Children As XPathNodeIterator
        Members = Navigator.Select("member")
        While Members.MoveNext
            Children = Members.Current.Select("name")
            If Children.Count > 0 Then
                Children.MoveNext()
                Dim Name As String = Children.Current.Value
                Children = Members.Current.Select("value")
                If Children.Count > 0 Then
                    Children.MoveNext()
                    Dim Value As String = Children.Current.Value
                    If Result.Contains(Name) Then
                        Result(Name) = Value
                    Else
                        Result.Add(Name, Value)
                    End If
                End If
            End If
        End While
        Return Result
    End Function

    ''' <summary>
    ''' Each data/value child is parsed recursively, so nested arrays and structs keep their types.
    ''' An array with no values gives an empty Object array.
    ''' </summary>
    Private Shared Function ParseArray(ByVal Navigator As XPathNavigator) As Object()
        Dim Result As New ArrayList
        Dim Members As XPathNodeIterator = Navigator.Select("data/value")
        While Members.MoveNext
            Result.Add(ParseValue(Members.Current))
        End While
        Return Result.ToArray
    End Function

    ''' <summary>
    ''' Only the first child element of the value node decides the type. For example, int and i4
    ''' give an Integer, and boolean gives True only for the text "1". dateTime.iso8601 must match
    ''' yyyyMMdd, a literal T, then HH:mm:ss exactly. Any other element name, double included,
    ''' raises ACCTivateException. A value with no child element returns an empty string.
    ''' </summary>
    Public Shared Function ParseValue(ByVal Navigator As XPathNavigator) As Object
        Dim Iterator As XPathNodeIterator = Navigator.SelectChildren(XPathNodeType.Element)
        If Iterator.MoveNext Then
            If Iterator.Current.Name = "i4" Or Iterator.Current.Name = "int" Then
                Return CInt(Iterator.Current.Value)
            ElseIf Iterator.Current.Name = "string" Then
                Return Iterator.Current.Value
            ElseIf Iterator.Current.Name = "boolean" Then
                Return IIf(Iterator.Current.Value = "1", True, False)
            ElseIf Iterator.Current.Name = "dateTime.iso8601" Then
                Return DateTime.ParseExact(Iterator.Current.Value, "yyyyMMddTHH\:mm\:ss", CultureInfo.InvariantCulture)
            ElseIf Iterator.Current.Name = "array" Then
                Return ParseArray(Iterator.Current)
            ElseIf Iterator.Current.Name = "struct" Then
                Return ParseStruct(Iterator.Current)
            Else
                Throw New ACCTivateException("Unknown XML-RPC type '" & Iterator.Current.Name & "'")
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Recursively appends one value element. The order of checks matters: Hashtable and DBNull are
    ''' tested before the general Object branch, which would otherwise take them. Nothing fails
    ''' every TypeOf test and IsDBNull, so it reaches the final Else and raises an exception.
    ''' </summary>
    Public Shared Sub FormatValue(ByVal Result As StringBuilder, ByVal Value As Object)
        Dim Key As Object, I As Integer
        Result.Append("<value>")
        ' All four integer widths become int. A Long outside the Integer range is still written as
        ' int text.
        If TypeOf (Value) Is Integer OrElse TypeOf (Value) Is Short OrElse TypeOf (Value) Is Byte OrElse TypeOf (Value) Is Long Then
            Result.Append("<int>" & CStr(Value) & "</int>")
        ElseIf TypeOf (Value) Is Boolean Then
            Result.Append("<boolean>" & IIf(CBool(Value), "1", "0") & "</boolean>")
        ElseIf TypeOf (Value) Is String Then
            ' Only string content is escaped. Struct member names and the method name are appended
            ' as given.
            Result.Append("<string>" & WebserviceUtilities.EscapeHTML(CStr(Value)) & "</string>")
        ElseIf TypeOf (Value) Is Double OrElse TypeOf (Value) Is Decimal OrElse TypeOf (Value) Is Single Then
            ' The invariant culture fixes the decimal point, so 1.5 is written as "1.5" whatever
            ' the machine's locale.
            Result.Append("<double>" & Convert.ToString(Value, CultureInfo.InvariantCulture) & "</double>")
        ElseIf TypeOf (Value) Is Array Then
            Result.Append("<array><data>")
            ' Value is typed Object, so LBound, UBound and Value(I) are resolved late-bound at run
            ' time and walk the array's actual bounds.
            For I = LBound(Value) To UBound(Value)
                FormatValue(Result, Value(I))
            Next I
            Result.Append("</data></array>")
        ElseIf TypeOf (Value) Is Date Then
            Result.Append("<dateTime.iso8601>")
            Result.Append(CDate(Value).ToString("yyyyMMddTHH\:mm\:ss"))
            Result.Append("</dateTime.iso8601>")
        ElseIf TypeOf (Value) Is Hashtable Then
            Result.Append("<struct>")
            ' A Hashtable is unordered, so the member order in the output follows its key
            ' enumeration and not insertion order.
            For Each Key In CType(Value, Hashtable).Keys
                Result.Append("<member>")
                Result.Append("<name>")
                Result.Append(Key)
                Result.Append("</name>")
                FormatValue(Result, CType(Value, Hashtable)(Key))
                Result.Append("</member>")
            Next
            Result.Append("</struct>")
        ElseIf IsDBNull(Value) Then
            Result.Append("<string></string>")
        ElseIf TypeOf (Value) Is Object Then
            Result.Append("<struct>")
            Dim Fi As FieldInfo
            For Each Fi In Value.GetType.GetFields
                Result.Append("<member>")
                Result.Append("<name>")
                Result.Append(Fi.Name)
                Result.Append("</name>")
                FormatValue(Result, Fi.GetValue(Value))
                Result.Append("</member>")
            Next Fi
            Result.Append("</struct>")
        Else
            Throw New ACCTivateException("Cannot serialize datatype '" & TypeName(Value) & "' to XML-RPC")
        End If
        Result.Append("</value>")
    End Sub


    ''' <summary>
    ''' Calling Request("m", 5) produces the XML declaration followed by methodCall, methodName m,
    ''' and params holding param/value/int 5. With no parameters the params element is left out
    ''' entirely.
    ''' </summary>
    Public Shared Function Request(ByVal MethodName As String, ByVal ParamArray Parameters() As Object) As String
        Dim Result As New StringBuilder
        Dim I As Integer
        Result.Append("<?xml version=""1.0"" encoding=""UTF-8""?>" & "<methodCall>" & "<methodName>")
        Result.Append(MethodName)
        Result.Append("</methodName>")
        If Not Parameters Is Nothing AndAlso Parameters.Length > 0 Then
            Result.Append("<params>")
            For I = LBound(Parameters) To UBound(Parameters)
                Result.Append("<param>")
                FormatValue(Result, Parameters(I))
                Result.Append("</param>")
            Next
            Result.Append("</params>")
        End If
        Result.Append("</methodCall>")
        Return Result.ToString
    End Function

    ''' <summary>
    ''' Runs on a thread-pool thread when the registered wait ends. Only a real timeout aborts the
    ''' request, which makes the pending operation finish and the End call raise a WebException.
    ''' </summary>
    Private Shared Sub RequestTimeout(ByVal State As Object, ByVal TimedOut As Boolean)
        If TimedOut Then CType(State, WebRequest).Abort()
    End Sub

    ''' <summary>
    ''' Completion callback for both BeginGetRequestStream and BeginGetResponse. It only wakes the
    ''' waiting thread, which then calls the matching End method itself.
    ''' </summary>
    Private Sub AsyncComplete(ByVal Result As IAsyncResult)
        SyncLock MonObject
            Monitor.Pulse(MonObject)
        End SyncLock
    End Sub

    ''' <summary>
    ''' GET wrapper. An empty body and empty content type make PerformRequest skip the
    ''' request-stream step. The response headers are collected and discarded.
    ''' </summary>
    Public Function GetRequestReturnString(ByVal Url As String,
                                           Optional ByVal TempDirectory As String = "",
                                           Optional ByVal Name As String = "",
                                           Optional ByVal WriteLog As Boolean = False,
                                           Optional ByVal AdditionalHeaders As Dictionary(Of String, String) = Nothing,
                                           Optional ByVal Username As String = "",
                                           Optional ByVal Password As String = "",
                                           Optional ByVal ReturnHttpErrorResult As Boolean = False,
                                           Optional ByRef HttpStatusCode As Integer = Nothing) As String
        Dim ResponseHeaders As System.Net.WebHeaderCollection = Nothing
        Return PerformRequest(Url, "GET", "", TempDirectory, Name, WriteLog, "", AdditionalHeaders, Username, Password, ReturnHttpErrorResult, HttpStatusCode, ResponseHeaders)
    End Function

    ''' <summary>
    ''' Same GET call, taking the temp directory and the logging switch from the connector state and
    ''' its template.
    ''' </summary>
    Public Function GetRequestReturnString(ByVal Url As String,
                                           ByVal State As DataExchange.ConnectorState,
                                           Optional ByVal Name As String = "",
                                           Optional ByVal AdditionalHeaders As Dictionary(Of String, String) = Nothing,
                                           Optional ByVal Username As String = "",
                                           Optional ByVal Password As String = "",
                                           Optional ByVal ReturnHttpErrorResult As Boolean = False,
                                           Optional ByRef HttpStatusCode As Integer = Nothing) As String
        Dim ResponseHeaders As System.Net.WebHeaderCollection = Nothing
        Return PerformRequest(Url, "GET", "", State.TempDirectory, Name, State.Template.WriteLog, "", AdditionalHeaders, Username, Password, ReturnHttpErrorResult, HttpStatusCode, ResponseHeaders)
    End Function

    ''' <summary>
    ''' The single path for all HTTP calls. It holds the instance lock for the whole exchange, so
    ''' calls on one instance run one at a time. HttpStatusCode and ResponseHeaders are ByRef
    ''' outputs. For a WebException that carries a response, ReturnHttpErrorResult decides between
    ''' throwing and returning the error body.
    ''' </summary>
    Public Function PerformRequest(ByVal Url As String,
                                   ByVal Method As String,
                                   Optional ByVal Request As String = "",
                                   Optional ByVal TempDirectory As String = "",
                                   Optional ByVal Name As String = "",
                                   Optional ByVal WriteLog As Boolean = False,
                                   Optional ByVal ContentType As String = "",
                                   Optional ByVal AdditionalHeaders As Dictionary(Of String, String) = Nothing,
                                   Optional ByVal Username As String = "",
                                   Optional ByVal Password As String = "",
                                   Optional ByVal ReturnHttpErrorResult As Boolean = False,
                                   Optional ByRef HttpStatusCode As Integer = Nothing,
                                   Optional ByRef ResponseHeaders As System.Net.WebHeaderCollection = Nothing) As String
        Dim Result As String = ""
        Dim BodyEncoding As UTF8Encoding = New UTF8Encoding(False)
        Dim HttpRequest As WebRequest = Nothing
        Dim AsynchResult As IAsyncResult
        Dim StatusCode As Integer
        SyncLock Me
            If Canceled Then Throw New ACCTivateCancelException("Canceled by user.")
            ' Both the logging switch and a non-empty Name are required. The request is written
            ' into TempDirectory\Protocol as Name_request.xml, with each field escaped inside a
            ' small wrapper document.
            If WriteLog And Name <> "" Then
                DataExchange.WebShoppingCartSync.WriteText(TempDirectory & "\Protocol", Name & "_request.xml", "<request>" &
                    "<method>" & Common.EscapeHTML(Method, False) & "</method>" &
                    "<content-type>" & Common.EscapeHTML(ContentType, False) & "</content-type>" &
                    "<url>" & Common.EscapeHTML(Url, False) & "</url>" &
                    "<message>" & Common.EscapeHTML(Request, False) & "</message></request>")
            End If

            HttpRequest = WebRequest.Create(Url)
            ' Credentials are attached only when both user name and password are non-empty.
            If Username <> "" And Password <> "" Then HttpRequest.Credentials = New NetworkCredential(Username, Password)
            ' Timeout is in milliseconds. It is also the interval handed to the thread-pool wait
            ' below, which enforces it for the asynchronous calls.
            HttpRequest.Timeout = 3000000
            ' The method is upper-cased, so "post" is sent as POST.
            HttpRequest.Method = UCase(Method)
            If ContentType <> "" Then HttpRequest.ContentType = ContentType
            If AdditionalHeaders IsNot Nothing Then
                For Each Header As String In AdditionalHeaders.Keys
                    HttpRequest.Headers.Add(Header, AdditionalHeaders(Header))
                Next
            End If

            ' A body is written only when a content type is given. A POST or PUT with an empty
            ' ContentType therefore sends no body at all.
            If ContentType <> "" Then
                Completed = False
                AsynchResult = HttpRequest.BeginGetRequestStream(AddressOf AsyncComplete, Nothing)
                ' The executeOnlyOnce argument is True, so RequestTimeout runs once: either when
                ' the operation's wait handle is signalled or when the timeout elapses.
                ThreadPool.RegisterWaitForSingleObject(AsynchResult.AsyncWaitHandle, AddressOf RequestTimeout, HttpRequest, HttpRequest.Timeout, True)
                SyncLock MonObject
                    ' The flags are checked under the same lock that AsyncComplete and Cancel take
                    ' before pulsing. A completion that happens before the wait starts is
                    ' therefore caught by the check, and the loop also ignores a pulse that is not
                    ' for this operation.
                    While Not AsynchResult.IsCompleted And Not Canceled
                        Monitor.Wait(MonObject)
                    End While
                End SyncLock
                If Canceled Then
                    HttpRequest.Abort()
                    Throw New ACCTivateCancelException("Canceled by user.")
                End If
                Using RequestStream As Stream = HttpRequest.EndGetRequestStream(AsynchResult)
                    ' The body is encoded as UTF-8 without a byte-order mark.
                    Using StreamWriter As New StreamWriter(RequestStream, BodyEncoding)
                        StreamWriter.Write(Request)
                        StreamWriter.Dispose()
                    End Using
                End Using
            End If

            ' A second wait cycle for the response, handled the same way as the request-stream
            ' wait above.
            Completed = False
            AsynchResult = HttpRequest.BeginGetResponse(AddressOf AsyncComplete, Nothing)
            ThreadPool.RegisterWaitForSingleObject(AsynchResult.AsyncWaitHandle, AddressOf RequestTimeout, HttpRequest, HttpRequest.Timeout, True)
            SyncLock MonObject
                While Not AsynchResult.IsCompleted And Not Canceled
                    Monitor.Wait(MonObject)
                End While
            End SyncLock
            If Canceled Then
                HttpRequest.Abort()
                Throw New ACCTivateCancelException("Canceled by user.")
            End If

            Try
                ' EndGetResponse raises a WebException for HTTP error statuses and for requests
                ' aborted by timeout or Cancel. Those cases land in the Catch below.
                Using HttpResponse As WebResponse = HttpRequest.EndGetResponse(AsynchResult)
                    Using ResponseStream As Stream = HttpResponse.GetResponseStream()
                        Using StreamReader As New StreamReader(ResponseStream, System.Text.Encoding.UTF8)
                            Result = StreamReader.ReadToEnd()
                        End Using
                    End Using
                    ResponseHeaders = HttpResponse.Headers
                End Using
                ' Set for any response returned without an exception, so a 201 or 204 is also
                ' reported as 200.
                HttpStatusCode = 200
            Catch Wex As WebException
                ' Error body is read as UTF-8. Status code and headers are taken only for protocol
                ' errors, so StatusCode stays 0 for other failures. With ReturnHttpErrorResult
                ' set, the error body is returned as the result. Otherwise it is appended to the
                ' exception message.
                If Wex.Response IsNot Nothing Then
                    Result = System.Text.Encoding.UTF8.GetString(Common.ReadAllBytes(Wex.Response.GetResponseStream))
                    If Wex.Status = WebExceptionStatus.ProtocolError Then
                        Dim StatusResponse As HttpWebResponse = Wex.Response
                        StatusCode = StatusResponse.StatusCode
                        ResponseHeaders = StatusResponse.Headers
                        HttpStatusCode = StatusCode
                    End If

                    If ReturnHttpErrorResult = False Then
                        Throw New ACCTivateHttpRequestException(Wex.Message & "  " & Result, StatusCode)
                    End If
                Else
                    Throw New ACCTivateException(Wex.Message)
                End If
            End Try
            If WriteLog And Name <> "" Then
                ' Guards StartsWith against a Nothing result before logging.
                Result = If(Result, String.Empty)
                ' The log file extension follows the first character, so a body beginning with {
                ' or [ is saved as Name_response.json and anything else as Name_response.xml.
                DataExchange.WebShoppingCartSync.WriteText(TempDirectory & "\Protocol", Name & "_response" &
                                                           If(Result.StartsWith("{") OrElse Result.StartsWith("["),
                                                           ".json", ".xml"), Result)
            End If

            Return Result
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns text for a fixed set of codes and otherwise the number itself, so 302 gives "302".
    ''' </summary>
    Public Shared Function GetStatusCodeDescription(ByVal StatusCode As Integer) As String
        Select Case StatusCode
            Case 200
                Return "OK"
            Case 201
                Return "Created"
            Case 204
                Return "No Content"
            Case 400
                Return "Bad Request"
            Case 401
                Return "Unauthorized"
            Case 403
                Return "Forbidden"
            Case 404
                Return "Not Found"
            Case 405
                Return "Method Not Allowed"
            Case 429
                Return "Too Many Requests"
            Case 500
                Return "Internal Server Error"
            Case Else
                Return CStr(StatusCode)
        End Select
    End Function

    ''' <summary>
    ''' POST wrapper. The text/xml default makes PerformRequest send the body. Passing an empty
    ''' ContentType would suppress it.
    ''' </summary>
    Public Function PostRequestReturnString(ByVal Url As String,
                                            ByVal Request As String,
                                            Optional ByVal TempDirectory As String = "",
                                            Optional ByVal Name As String = "",
                                            Optional ByVal WriteLog As Boolean = False,
                                            Optional ByVal ContentType As String = "text/xml",
                                            Optional ByVal AdditionalHeaders As Dictionary(Of String, String) = Nothing,
                                            Optional ByVal Username As String = "",
                                            Optional ByVal Password As String = "",
                                            Optional ByVal ReturnHttpErrorResult As Boolean = False,
                                            Optional ByRef HttpStatusCode As Integer = Nothing) As String
        Dim ResponseHeaders As System.Net.WebHeaderCollection = Nothing
        Return PerformRequest(Url, "POST", Request, TempDirectory, Name, WriteLog, ContentType, AdditionalHeaders, Username, Password, ReturnHttpErrorResult, HttpStatusCode, ResponseHeaders)
    End Function

    ''' <summary>
    ''' POST using the connector state's temp directory and logging switch.
    ''' </summary>
    Public Function PostRequestReturnString(ByVal Url As String,
                                            ByVal Request As String,
                                            ByVal State As DataExchange.ConnectorState,
                                            Optional ByVal Name As String = "",
                                            Optional ByVal ContentType As String = "text/xml",
                                            Optional ByVal AdditionalHeaders As Dictionary(Of String, String) = Nothing,
                                            Optional ByVal Username As String = "",
                                            Optional ByVal Password As String = "",
                                            Optional ByVal ReturnHttpErrorResult As Boolean = False,
                                            Optional ByRef HttpStatusCode As Integer = Nothing) As String
        Dim ResponseHeaders As System.Net.WebHeaderCollection = Nothing
        Return PerformRequest(Url, "POST", Request, State.TempDirectory, Name, State.Template.WriteLog, ContentType, AdditionalHeaders, Username, Password, ReturnHttpErrorResult, HttpStatusCode, ResponseHeaders)
    End Function

    ''' <summary>
    ''' Same as the state-based POST but sends PUT.
    ''' </summary>
    Public Function PutRequestReturnString(ByVal Url As String,
                                           ByVal Request As String,
                                           ByVal State As DataExchange.ConnectorState,
                                           Optional ByVal Name As String = "",
                                           Optional ByVal ContentType As String = "text/xml",
                                           Optional ByVal AdditionalHeaders As Dictionary(Of String, String) = Nothing,
                                           Optional ByVal Username As String = "",
                                           Optional ByVal Password As String = "",
                                           Optional ByVal ReturnHttpErrorResult As Boolean = False,
                                           Optional ByRef HttpStatusCode As Integer = Nothing) As String
        Dim ResponseHeaders As System.Net.WebHeaderCollection = Nothing
        Return PerformRequest(Url, "PUT", Request, State.TempDirectory, Name, State.Template.WriteLog, ContentType, AdditionalHeaders, Username, Password, ReturnHttpErrorResult, HttpStatusCode, ResponseHeaders)
    End Function

    ''' <summary>
    ''' HTTP errors always throw here, since ReturnHttpErrorResult is False and the status code is
    ''' thrown away. The body must parse as exactly one root element, and an XML-RPC fault is turned
    ''' into an exception before the navigator is returned.
    ''' </summary>
    Public Function PostRequestReturnXml(ByVal Url As String,
                                         ByVal RequestXml As String,
                                         Optional ByVal TempDirectory As String = "",
                                         Optional ByVal Name As String = "",
                                         Optional ByVal WriteLog As Boolean = False,
                                         Optional ByVal ContentType As String = "text/xml",
                                         Optional ByVal AcceptDTD As Boolean = False) As XPathNavigator
        Dim ResponseXml As String
        Dim XPathDoc As XPathDocument
        Dim Xml As XPathNavigator

        Dim DummyHttpStatusCode As Integer = Nothing
        ResponseXml = PostRequestReturnString(Url, RequestXml, TempDirectory, Name, WriteLog, ContentType, Nothing, "", "", False, DummyHttpStatusCode)
        XPathDoc = NewXPathDocument(ResponseXml, AcceptDTD)
        Xml = XPathDoc.CreateNavigator()

        CheckForError(Xml)
        Return Xml
    End Function

    Public Function PostXmlRpcReturnSimplifiedResult(ByVal TempDirectory As String, ByVal Name As String, ByVal Url As String, ByVal RequestXml As String, ByVal WriteLog As Boolean) As String
        Dim Xml As XPathNavigator
        Dim Result As String

        ' Logs the raw request itself. The later call passes no Name, so PerformRequest does not
        ' log it again.
        If WriteLog And Name <> "" Then
            DataExchange.WebShoppingCartSync.WriteText(TempDirectory & "\Protocol", Name & "_request.xml", RequestXml)
        End If

        Xml = PostRequestReturnXml(Url, RequestXml)
        Result = SimplifyResult(Xml)
        ' A response without params simplifies to an empty string, so the whole response markup is
        ' returned and logged instead.
        If Result = "" Then
            Result = Xml.InnerXml
        End If
        If WriteLog And Name <> "" Then
            DataExchange.WebShoppingCartSync.WriteText(TempDirectory & "\Protocol", Name & "_response.xml", Result)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Collects each fault member as a "name = value" line and throws them all in one exception.
    ''' For example, faultCode 4 and faultString "Busy" become "faultCode = 4" and "faultString =
    ''' Busy". The value text drops its type element, and a response without a fault passes
    ''' silently.
    ''' </summary>
    Private Shared Sub CheckForError(ByVal Navigator As XPathNavigator)
        Dim Struct As XPathNodeIterator
        Dim Element As XPathNodeIterator
        Dim Name As String
        Dim Value As String
        Dim Result As New StringBuilder
        Struct = Navigator.Select("methodResponse/fault/value/struct/member")
        If Struct.Count > 0 Then
            While Struct.MoveNext()
                If Result.Length > 0 Then
                    Result.Append(vbCrLf)
                End If
                Element = Struct.Current.Select("name")
                Element.MoveNext()
                Name = Element.Current.Value
                Element = Struct.Current.Select("value")
                Element.MoveNext()
                Value = Element.Current.Value
                Result.Append(Name)
                Result.Append(" = ")
                Result.Append(Value)
            End While
            Throw New ACCTivateException("XML-RPC webservice returned error:" & vbCrLf & Result.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Writes a value as plain XML. Arrays become array/value elements, and each struct member
    ''' becomes an element named after the member. A member whose name starts with a non-letter gets
    ''' a Member_ prefix, so "1x" becomes Member_1x. Scalars are written as bare text, and an empty
    ''' value writes nothing.
    ''' </summary>
    Private Shared Sub SimplifyValue(ByVal Out As XmlWriter, ByVal Navigator As XPathNavigator)
        Dim Iterator As XPathNodeIterator = Navigator.SelectChildren(XPathNodeType.Element)
        If Iterator.MoveNext Then
            If Iterator.Current.Name = "array" Then
                Dim Values As XPathNodeIterator = Iterator.Current.Select("data/value")
                Out.WriteStartElement("array")
                While Values.MoveNext()
                    Out.WriteStartElement("value")
                    SimplifyValue(Out, Values.Current)
                    Out.WriteEndElement()
                End While
                Out.WriteEndElement()
            ElseIf Iterator.Current.Name = "struct" Then
                Dim Members As XPathNodeIterator = Iterator.Current.Select("member")
                While Members.MoveNext()
                    Dim Name As XPathNodeIterator = Members.Current.Select("name")
                    If Name.MoveNext() Then
                        Out.WriteStartElement(IIf(Char.IsLetter(Name.Current.Value(0)), Name.Current.Value, "Member_" & Name.Current.Value))
                        Name = Members.Current.Select("value")
                        ' A named member without a value still produces an empty element. A member
                        ' without a name is dropped.
                        If Name.MoveNext Then
                            SimplifyValue(Out, Name.Current)
                        End If
                        Out.WriteEndElement()
                    End If
                End While
            Else
                Out.WriteValue(Iterator.Current.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the first param is used. A struct result therefore becomes sibling elements without a
    ''' common parent, such as two member elements side by side, and a scalar becomes bare text.
    ''' </summary>
    Public Shared Function SimplifyResult(ByVal XmlRpcResult As XPathNavigator) As String
        Dim Values As XPathNodeIterator
        Dim Writer As XmlTextWriter
        Dim Result As New StringWriter

        Values = XmlRpcResult.Select("methodResponse/params/param/value")
        Writer = New XmlTextWriter(Result)
        If Values.MoveNext Then
            SimplifyValue(Writer, Values.Current)
        End If
        ' Closing the writer flushes it, so the StringWriter holds the complete output before it
        ' is read.
        Writer.Close()
        Return Result.ToString
    End Function

    ''' <summary>
    ''' Fragment conformance lets the reader accept several top-level nodes. The Strict check then
    ''' requires exactly one top-level node of any kind, and that node must be an element, so a
    ''' comment beside the root also fails. With AcceptDTD, the text is read as a document with its
    ''' DTD skipped. Otherwise a DTD makes the reader throw.
    ''' </summary>
    Public Shared Function NewXPathDocument(ByVal XmlValue As String,
                                            Optional ByVal AcceptDTD As Boolean = False,
                                            Optional ByVal Strict As Boolean = True,
                                            Optional ByVal Namespaces As System.Xml.XmlNamespaceManager = Nothing) As XPathDocument
        Dim XmlDoc As XPathDocument, Context As XmlParserContext, Settings As XmlReaderSettings, Reader As XmlReader
        Dim Navigator As XPathNavigator, Nodes As XPathNodeIterator, ElementIterator As XPathNodeIterator
        Context = New XmlParserContext(Nothing, Namespaces, Nothing, XmlSpace.Default)
        Settings = New XmlReaderSettings()
        Settings.ConformanceLevel = If(AcceptDTD, ConformanceLevel.Document, ConformanceLevel.Fragment)
        Settings.DtdProcessing = If(AcceptDTD, DtdProcessing.Ignore, DtdProcessing.Prohibit)
        Reader = XmlReader.Create(New System.IO.StringReader(XmlValue), Settings, Context)
        XmlDoc = New XPathDocument(Reader)
        Navigator = XmlDoc.CreateNavigator()
        Nodes = Navigator.SelectChildren(XPathNodeType.All)
        ElementIterator = Navigator.SelectChildren(XPathNodeType.Element)
        If Strict And (Nodes.Count <> 1 Or ElementIterator.Count <> 1) Then
            ' Empty or whitespace-only input gets its own message, separate from malformed
            ' content.
            If Trim(XmlValue) = "" Then
                Throw New ACCTivateException("Webservice returned zero length data.  This may be caused by a network connection issue or because the webservice was not able to process the request.")
            Else
                Throw New ACCTivateException("Invalid XML document: " & XmlValue)
            End If
        End If
        Return XmlDoc
    End Function

    ''' <summary>
    ''' Same single-root check as NewXPathDocument, always applied, loading into an editable
    ''' XmlDocument with the reader's default DTD handling.
    ''' </summary>
    Public Shared Function NewXmlDocument(ByVal XmlValue As String) As System.Xml.XmlDocument
        Dim X As XmlDocument, Settings As New System.Xml.XmlReaderSettings, R As System.Xml.XmlReader
        Dim Nav As System.Xml.XPath.XPathNavigator
        Dim Nodes As XPath.XPathNodeIterator
        Dim ElementIterator As XPath.XPathNodeIterator
        Settings.ConformanceLevel = ConformanceLevel.Fragment
        R = System.Xml.XmlReader.Create(New System.IO.StringReader(XmlValue), Settings)
        X = New XmlDocument()
        X.Load(R)
        Nav = X.CreateNavigator()
        Nodes = Nav.SelectChildren(System.Xml.XPath.XPathNodeType.All)
        ElementIterator = Nav.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        If Nodes.Count <> 1 Or ElementIterator.Count <> 1 Then
            If Trim(XmlValue) = "" Then
                Throw New ACCTivateException("Webservice returned zero length data.  This may be caused by a network connection issue or because the webservice was not able to process the request.")
            Else
                Throw New ACCTivateException("Invalid XML document: " & XmlValue)
            End If
        End If
        Return X
    End Function

    ''' <summary>
    ''' Opens a file as a fragment reader with DTDs ignored and no resolver, so no external
    ''' resources are fetched. The caller owns the returned reader and must close it.
    ''' </summary>
    Public Shared Function NewXmlReader(ByVal Filepath As String) As XmlReader
        Dim XmlSettings As New XmlReaderSettings()
        XmlSettings.DtdProcessing = DtdProcessing.Ignore
        XmlSettings.XmlResolver = Nothing
        XmlSettings.ConformanceLevel = ConformanceLevel.Fragment
        Return XmlReader.Create(Filepath, XmlSettings)
    End Function

End Class

End Namespace
