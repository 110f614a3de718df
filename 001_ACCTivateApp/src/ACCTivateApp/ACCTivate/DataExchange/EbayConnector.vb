' Connects the application to eBay's Trading API through XML posts. It authorizes by storing a
' session ID and then a token in the template's Source options. It downloads orders page by page
' and, where needed, adds GetItem data to each order item. It also uploads inventory quantities
' and shipment tracking. Every call goes through PostRequest, which posts with the shared XmlRpc
' helper and hands the reply to CheckResult, which parses it into an EbayResult and decides from
' the Ack and error codes whether to log, throw or continue. While eBay reports throttling,
' PostRequest waits ten seconds and posts again.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
Imports System.Linq
Imports System.Collections.Generic


Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class EbayConnector
    Inherits ShoppingCartConnector
    Implements IAuthorization, IDownloadOrdersByDateRange, IDownloadOrders, IUploadInventory, IUploadShipments

    ''' <summary>
    ''' Created in the constructor and reused for every post; Cancel forwards to it as well as to
    ''' the base class.
    ''' </summary>
    Private m_XmlRpc As XmlRpc

    ' Prefixes under which responses are read: ns1 for the Trading API (GetSKUs also writes it
    ' out), ns2 for the bulk data exchange service, whose error nodes are read as ns2.
    Private Const NamespacePrefix As String = "ns1"
    Private Const NamespaceURI As String = "urn:ebay:apis:eBLBaseComponents"
    Private Const UploadJobNamespacePrefix As String = "ns2"
    Private Const UploadJobNamespaceURI As String = "http://www.ebay.com/marketplace/services"
    ''' <summary>
    ''' Acts as a floor: EbayApiVersion uses the template's value only when it is higher than this.
    ''' </summary>
    Private Const CurrentEbayApiVersion As Integer = 1113

    ' The application's own eBay developer keys (kept encrypted) are not among the files.
    Private Const SandboxRuName As String = ""
    Private Const ProductionRuName As String = ""
    Private Const SandboxAppID As String = ""
    Private Const ProductionAppID As String = ""
    Private Const SandboxDevID As String = ""
    Private Const ProductionDevID As String = ""
    Private Const SandboxCert As String = ""
    Private Const ProductionCert As String = ""

    Public Overrides ReadOnly Property WebStoreType() As String
        Get
            Return "Ebay"
        End Get
    End Property

    Sub New(ByVal State As ConnectorState)
        MyBase.New(State)
        m_XmlRpc = New XmlRpc
    End Sub

    Public Overrides Sub Cancel()
        MyBase.Cancel()
        If (m_XmlRpc IsNot Nothing) Then m_XmlRpc.Cancel()
    End Sub

    Public Overrides ReadOnly Property DateTimeFormat As String
        Get
            ' Produces an ISO 8601 timestamp with milliseconds and a literal Z, so callers must
            ' convert values to UTC first, as DownloadOrders does with ToUniversalTime.
            Return "yyyy'-'MM'-'dd'T'HH':'mm':'ss'.'fff'Z'"
        End Get
    End Property

    ''' <summary>
    ''' Sent in the GetSessionID request and placed in the sign-in URL that IsAuthorized logs, so
    ''' both use the same sandbox or production value.
    ''' </summary>
    Private ReadOnly Property RuName() As String
        Get
            Return Common.DecryptPassword(If(IsSandbox(), SandboxRuName, ProductionRuName), "<decryption-key>")
        End Get
    End Property

    Private ReadOnly Property AppID() As String
        Get
            Return Common.DecryptPassword(If(IsSandbox(), SandboxAppID, ProductionAppID), "<decryption-key>")
        End Get
    End Property

    Private ReadOnly Property DevID() As String
        Get
            Return Common.DecryptPassword(If(IsSandbox(), SandboxDevID, ProductionDevID), "<decryption-key>")
        End Get
    End Property

    Private ReadOnly Property Cert() As String
        Get
            Return Common.DecryptPassword(If(IsSandbox(), SandboxCert, ProductionCert), "<decryption-key>")
        End Get
    End Property

    ''' <summary>
    ''' Every response is read through this parser, so the ns1, ns2 and xsi prefixes can be used in
    ''' any XPath string in this class.
    ''' </summary>
    Private Shared Function Parse(ByVal Xml As String) As XPathParser
        Dim Parser = New XPathParser(Xml)
        Parser.Namespaces.AddNamespace(NamespacePrefix, NamespaceURI)
        Parser.Namespaces.AddNamespace(UploadJobNamespacePrefix, UploadJobNamespaceURI)
        Parser.Namespaces.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
        Return Parser
    End Function

    ''' <summary>
    ''' Registers the same prefixes on a document-backed parser, used where the tree must be edited
    ''' and serialized again, as GetSKUs does through its Doc property.
    ''' </summary>
    Private Shared Function ParseXmlDocument(ByVal Xml As String) As XPathParserXmlDocument
        Dim Parser = New XPathParserXmlDocument(Xml)
        Parser.Namespaces.AddNamespace(NamespacePrefix, NamespaceURI)
        Parser.Namespaces.AddNamespace(UploadJobNamespacePrefix, UploadJobNamespaceURI)
        Parser.Namespaces.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")
        Return Parser
    End Function

    ''' <summary>
    ''' Parses one reply a single time and keeps the parser, so callers can read more values from
    ''' it. The constructor also relaxes severities for certain known error codes, so CheckResult
    ''' can treat them as warnings.
    ''' </summary>
    Private Class EbayResult
        Class EbayError
            ''' <summary>
            ''' Nav points at one Errors element, and each field is read from that element's
            ''' children.
            ''' </summary>
            Public Sub New(ByVal Parser As XPathParser, ByVal Nav As XPathNavigator)
                Me.ErrorClassification = Parser.GetXPathValue(Nav, NamespacePrefix + ":ErrorClassification")
                Me.ErrorCode = Parser.GetXPathValue(Nav, NamespacePrefix + ":ErrorCode")
                Me.SeverityCode = Parser.GetXPathValue(Nav, NamespacePrefix + ":SeverityCode")
                Me.ShortMessage = Parser.GetXPathValue(Nav, NamespacePrefix + ":ShortMessage")
                Me.LongMessage = Parser.GetXPathValue(Nav, NamespacePrefix + ":LongMessage")
            End Sub

            Public ErrorClassification As String
            Public ErrorCode As String
            Public SeverityCode As String
            Public ShortMessage As String
            Public LongMessage As String
        End Class

        Public Sub New(ByVal Response As String)
            Me.Response = Response
            Me.Parser = Parse(Response)
            Me.Ack = Parser.GetValue("/*/" + NamespacePrefix + ":Ack")
            ' Only GetOrdersResponse carries this flag; the DownloadOrders loops use it to decide
            ' whether to request another page.
            Me.HasMoreOrders = Common.CBoolean(Parser.GetValue("/" + NamespacePrefix + ":GetOrdersResponse/" + NamespacePrefix + ":HasMoreOrders"))
            Dim nl As XPathNodeIterator = Parser.Select("/*/" + NamespacePrefix + ":Errors")

            Do While nl.MoveNext
                ' Errors elements marked xsi:nil="true" are empty placeholders and are left out of
                ' the list.
                If Parser.GetXPathValue(nl.Current.CreateNavigator, "@xsi:nil") <> "true" Then Errors.Add(New EbayError(Parser, nl.Current))
            Loop
            For Each row In Errors
                ' Code 518 marks the reply as throttled, which makes CheckResult accept it and
                ' PostRequest retry it.
                If row.ErrorCode = "518" Then
                    Throttled = True
                    Exit For
                End If
            Next
            For Each row In Errors
                ' Codes 21916255 and 515 are always downgraded to Warning. Trim lets codes with
                ' surrounding whitespace still match.
                If Trim(row.ErrorCode) = "21916255" Then
                    row.SeverityCode = "Warning"
                End If
            Next
            For Each row In Errors
                If Trim(row.ErrorCode) = "515" Then
                    row.SeverityCode = "Warning"
                End If
            Next
            ' If code 21919444 appears anywhere in the list, every entry with severity Error, plus
            ' any 21916964 or 16210 entry, becomes a Warning.
            Dim CustomError As Boolean = False
            For Each RowTest In Errors
                If Trim(RowTest.ErrorCode) = "21919444" Then
                    CustomError = True
                End If
            Next
            If CustomError = True Then
                For Each row In Errors
                    If Trim(row.ErrorCode) = "21916964" Then
                        row.SeverityCode = "Warning"
                    ElseIf Trim(row.ErrorCode) = "16210" Then
                        row.SeverityCode = "Warning"
                    ElseIf row.SeverityCode = "Error" Then
                        row.SeverityCode = "Warning"
                    End If
                Next
            End If
            ' When every remaining error is a Warning, Ack is overwritten to Warning. Example: Ack
            ' Failure with errors 515 and 21916255 becomes Ack Warning, so CheckResult neither
            ' logs nor throws for it.
            If Errors.Count > 0 Then
                Dim AllWarnings = True
                For Each error1 In Errors
                    If error1.SeverityCode <> "Warning" Then
                        AllWarnings = False
                        Exit For
                    End If
                Next
                If AllWarnings Then
                    Ack = "Warning"
                End If
            End If
        End Sub

        Public Response As String
        Public Parser As XPathParser
        Public Ack As String
        Public Errors As New List(Of EbayError)
        Public HasMoreOrders As Boolean
        Public Throttled As Boolean
    End Class

    ''' <summary>
    ''' Returns the parsed result, and logs and optionally throws when eBay reports a failure. An
    ''' empty Ack passes the first check, so replies without Ack are judged only by the ns2:errorId
    ''' check further down.
    ''' </summary>
    Private Function CheckResult( _
        ByVal Response As String, _
       Optional ByVal ThrowException As Boolean = True, _
       Optional ByVal NoteType As Log.EntryType = Log.EntryType.ErrorNote, _
       Optional ByVal AdditionalInformation As String = "" _
    ) As EbayResult
        Dim Result = New EbayResult(Response)
        ' Throttled replies are forced to Warning so they never throw here; PostRequest handles
        ' them by retrying.
        If Result.Throttled Then
            Result.Ack = "Warning"
        End If
        ' A failure is downgraded when every error is an item lookup miss. Example: two errors,
        ' both "Item not found.", give cnt 2 = Count and Ack becomes Warning. If one of them has a
        ' different message, cnt is 1 and the failure stands.
        If Not Common.IsIn(Result.Ack, "Success", "Warning", "") Then
            If Result.Errors.Count > 0 Then
                Dim cnt = 0
                For Each err As EbayResult.EbayError In Result.Errors
                    If err.ShortMessage = "Item cannot be accessed." OrElse _
                        err.ShortMessage = "Item not found." Then
                        cnt += 1
                    End If
                Next
                If cnt = Result.Errors.Count Then
                    Result.Ack = "Warning"
                End If
            End If
        End If
        If Not Common.IsIn(Result.Ack, "Success", "Warning", "") Then
            If Result.Errors.Count > 0 Then
                For Each err As EbayResult.EbayError In Result.Errors
                    ' An error with severity Error is always logged as ErrorNote; any other
                    ' severity uses the caller's NoteType, which the uploads set to WarningNote.
                    Dim t As Log.EntryType = If(err.SeverityCode = "Error", Log.EntryType.ErrorNote, NoteType)
                    m_State.Log.LogNote( _
                          "Status returned by eBay: " + Result.Ack _
                        + ", classification: " + err.ErrorClassification _
                        + ", severity: " + err.SeverityCode _
                        + If(err.ErrorCode <> "", ", error code " + err.ErrorCode, "") _
                        + ", short description: " + err.ShortMessage + AdditionalInformation, t)
                    m_State.Log.LogNote( _
                          If(err.SeverityCode = "Warning", "Warning", "Error") + " message from eBay: " + err.LongMessage, t)
                Next
            Else
                ' A failure without Errors elements gets a single note, and Ack Failure is always
                ' logged as an error.
                m_State.Log.LogNote("Status returned by eBay: " + Result.Ack + AdditionalInformation, If(Result.Ack = "Failure", Log.EntryType.ErrorNote, NoteType))
            End If
            ' The throw comes only after every error is logged, so the log keeps all of eBay's
            ' messages. With ThrowException False the result is returned and the caller carries
            ' on.
            If ThrowException Then Throw New ACCTivateException("The eBay webservice returned an error.")
        End If
        Dim ErrorId As String
        ' A second error format, read with //ns2 anywhere in the document. It is checked even when
        ' the Ack check passed, and an empty errorId means no error.
        ErrorId = Result.Parser.GetValue("//ns2:errorId")
        If Not Common.IsIn(ErrorId, "") Then
            m_State.Log.LogNote( _
                  "Error message from eBay: " _
                + Result.Parser.GetValue("//ns2:domain") + " " _
                + Result.Parser.GetValue("//ns2:subdomain") + " " _
                + Result.Parser.GetValue("//ns2:severity") + ": " _
                + Result.Parser.GetValue("//ns2:message") _
                + If(ErrorId <> "", " (" + ErrorId + ")", ""), _
                NoteType)
            If ThrowException Then Throw New ACCTivateException("The eBay webservice returned an error.")
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Posts to the template URL and checks the reply. The loop repeats the identical request, with
    ''' a ten-second pause between tries, until a reply without code 518 arrives or CheckResult
    ''' throws.
    ''' </summary>
    Private Function PostRequest( _
        ByVal Request As String, _
        ByVal Name As String, _
        ByVal Headers As Dictionary(Of String, String), _
        Optional ByVal ThrowException As Boolean = True, _
        Optional ByVal NoteType As Log.EntryType = Log.EntryType.ErrorNote, _
        Optional ByVal AdditionalInformation As String = "" _
    ) As EbayResult
        Dim Result As EbayResult
        Do
            Dim Response = m_XmlRpc.PostRequestReturnString( _
                m_State.Template.Url, Request, m_State, Name, "text/xml", Headers)
            Result = CheckResult(Response, ThrowException, NoteType, AdditionalInformation)
            If Result.Throttled Then
                System.Threading.Thread.Sleep(10000)
            End If
        Loop While Result.Throttled
        Return Result
    End Function

    ''' <summary>
    ''' The template option can raise the compatibility level but never lower it. Example: an option
    ''' of 1100 yields 1113, while 1200 yields 1200.
    ''' </summary>
    Private ReadOnly Property EbayApiVersion() As Integer
        Get
            Dim ApiVersion = Common.CInt2(m_State.Template.GetOption("Source", "CurrentEbayApiVersion"))
            If ApiVersion < CurrentEbayApiVersion Then ApiVersion = CurrentEbayApiVersion
            Return ApiVersion
        End Get
    End Property

    Private ReadOnly Property SiteId() As Integer
        Get
            Return Common.CInt2(m_State.Template.GetOption("Source", "EbaySiteId"))
        End Get
    End Property

    ''' <summary>
    ''' Developer keys go in only when IncludeIDs is True, which GetSessionID and FetchToken pass;
    ''' other calls carry the user token inside the request body. The Integer values are added
    ''' through implicit conversion to String.
    ''' </summary>
    Private Function CreateHeaders( _
        ByVal CallName As String, _
        Optional ByVal IncludeIDs As Boolean = False _
    ) As Dictionary(Of String, String)
        Dim Headers = New Dictionary(Of String, String)
        Headers.Add("X-EBAY-API-COMPATIBILITY-LEVEL", EbayApiVersion)
        If IncludeIDs Then
            Headers.Add("X-EBAY-API-DEV-NAME", DevID)
            Headers.Add("X-EBAY-API-APP-NAME", AppID)
            Headers.Add("X-EBAY-API-CERT-NAME", Cert)
        End If
        Headers.Add("X-EBAY-API-SITEID", SiteId)
        Headers.Add("X-EBAY-API-CALL-NAME", CallName)
        Return Headers
    End Function

    ''' <summary>
    ''' Sends the user token in the SOA security header instead of the request body. The operation
    ''' header is left out when CallName is empty.
    ''' </summary>
    Private Function CreateBulkHeaders( _
        ByVal CallName As String, _
        Optional ByVal IncludeIDs As Boolean = False _
    ) As Dictionary(Of String, String)
        Dim Headers = New Dictionary(Of String, String)
        Headers.Add("X-EBAY-SOA-SECURITY-TOKEN", _
                    Common.EscapeHTML(m_State.Template.GetOption("Source", "Token"), False _
                    ))
        If CallName <> "" Then Headers.Add("X-EBAY-SOA-OPERATION-NAME", CallName)
        Return Headers
    End Function

    ''' <summary>
    ''' Picks the host with the same IsSandbox test used for the developer keys.
    ''' </summary>
    Private ReadOnly Property BulkUrl() As String
        Get
            If IsSandbox() Then
                Return "https://webservices.sandbox.ebay.com/BulkDataExchangeService"
            Else
                Return "https://webservices.ebay.com/BulkDataExchangeService"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only an exact, case-insensitive match of this URL counts as sandbox, so any other spelling,
    ''' such as one with a trailing slash, is treated as production.
    ''' </summary>
    Private Function IsSandbox() As Boolean
        Return m_State.Template.Url.Equals("https://api.sandbox.ebay.com/ws/api.dll", StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' First step of authorization: asks eBay for a session ID tied to RuName. A failure throws,
    ''' because ThrowException keeps its default value.
    ''' </summary>
    Public Function GetSessionID() As String

        Dim Headers = New Dictionary(Of String, String)
        Dim Request As String
        Request = _
              "<?xml version=""1.0"" encoding=""utf-8""?>" _
            + "<GetSessionIDRequest xmlns=""urn:ebay:apis:eBLBaseComponents"">" _
            + "  <RuName>" + Common.EscapeHTML(RuName) + "</RuName>" _
            + "</GetSessionIDRequest>"
        Headers = CreateHeaders("GetSessionID", True)

        Dim Result = PostRequest(Request, "getsessionid_call", Headers)

        Return Result.Parser.GetValue("/" + NamespacePrefix + ":GetSessionIDResponse/" + NamespacePrefix + ":SessionID")
    End Function

    ''' <summary>
    ''' Second step: exchanges the stored session ID for a token once the user has signed in.
    ''' ThrowException is False, so an unsuccessful exchange is logged and returns False instead of
    ''' throwing.
    ''' </summary>
    Public Function FetchToken() As Boolean

        Dim Headers = New Dictionary(Of String, String)
        Dim Request As String

        Dim SessionID = m_State.Template.GetOption("Source", "SessionID")
        If SessionID = "" Then Return False

        Request = _
              "<?xml version=""1.0"" encoding=""utf-8""?>" _
            + "<FetchTokenRequest xmlns=""urn:ebay:apis:eBLBaseComponents"">" _
            + "  <SessionID>" + Common.EscapeHTML(SessionID) + "</SessionID>" _
            + "</FetchTokenRequest>"
        Headers = CreateHeaders("FetchToken", True)

        Dim Result = PostRequest(Request, "fetchtoken_call", Headers, False)

        Dim Token = Result.Parser.GetValue("/" + NamespacePrefix + ":FetchTokenResponse/" + NamespacePrefix + ":eBayAuthToken")
        ' The session ID is cleared once the token is saved, so later IsAuthorized calls take the
        ' token path. Update followed by AcceptChanges writes both options back through the
        ' session.
        If Token <> "" Then
            m_State.Template.SetOption("Source", "SessionID", "")
            m_State.Template.SetOption("Source", "Token", Token)
            m_State.Template.Update(m_State.Session)
            m_State.Template.AcceptChanges()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sends GetItem with IncludeItemSpecifics, because GetSKUs reads the SKU from ItemSpecifics.
    ''' The raw reply is saved as basename-product-N.xml.
    ''' </summary>
    Private Function DownloadProductByItemID( _
        ByVal ItemID As String, _
        ByVal OutBasename As String, _
        ByVal RequestNumber As Integer) As EbayResult

        Dim Request As String
        Request = _
              "<?xml version=""1.0"" encoding=""utf-8""?>" _
            + "<GetItemRequest xmlns=""urn:ebay:apis:eBLBaseComponents"">" _
            + "  <RequesterCredentials>" _
            + "    <eBayAuthToken>" + Common.EscapeHTML(m_State.Template.GetOption("Source", "Token")) + "</eBayAuthToken>" _
            + "  </RequesterCredentials>" _
            + "<IncludeItemSpecifics>true</IncludeItemSpecifics>" _
            + "<ItemID>" + Common.EscapeHTML(ItemID) + "</ItemID>" _
            + "</GetItemRequest>"

        Dim Result = PostRequest(Request, OutBasename & "-product-" & RequestNumber, CreateHeaders("GetItem"))
        m_State.WriteFile(OutBasename & "-product-" & RequestNumber & ".xml", Result.Response)
        Return Result
    End Function

    Public Function GetProductRecordByItemID( _
        ByVal ItemID As String, _
        ByVal OutBasename As String, _
        ByVal RequestNumber As Integer) As XPathParserXmlDocument
        Dim Result = DownloadProductByItemID(ItemID, OutBasename, RequestNumber)
        Return ParseXmlDocument(Result.Response)
    End Function

    ''' <summary>
    ''' Walks every Item under every order Transaction and returns the edited order XML. An item is
    ''' looked up with GetItem when the GetAllItemData option is on or when it has an ItemID but no
    ''' SKU. The whole GetItemResponse is then copied in as a child of the Item.
    ''' </summary>
    Public Function GetSKUs( _
        ByVal OrderResponseXml As String, _
        ByVal OutBasename As String _
    ) As String
        Dim Parser = ParseXmlDocument(OrderResponseXml)
        Dim GetAllItemData As Boolean = Common.CBoolean(Template.GetOption("Source", "GetAllItemData"), False)

        Dim Itr As XPathNodeIterator = Parser.Select( _
            "/" + NamespacePrefix + ":GetOrdersResponse/" + NamespacePrefix + ":OrderArray/" + NamespacePrefix + ":Order/" + NamespacePrefix + ":TransactionArray/" + NamespacePrefix + ":Transaction/" + NamespacePrefix + ":Item")
        ' Counts every Item, including ones that need no lookup, so file numbers can skip.
        ' Example: if only the third of three items lacks a SKU, only basename-product-3.xml is
        ' written.
        Dim RequestNumber As Integer = 1
        Do While Itr.MoveNext
            Dim ItemID = Parser.GetXPathValue(Itr.Current, NamespacePrefix + ":ItemID")
            Dim SKU = Parser.GetXPathValue(Itr.Current, NamespacePrefix + ":SKU")
            Dim ProductRecordDocument As XPathParserXmlDocument = Nothing
            If GetAllItemData OrElse (SKU = "" And ItemID <> "") Then
                ProductRecordDocument = GetProductRecordByItemID(ItemID, OutBasename, RequestNumber)
                Dim ProductRecordResult As XPathNodeIterator = ProductRecordDocument.Select("/" + NamespacePrefix + ":GetItemResponse")
                If ProductRecordResult.MoveNext Then
                    Itr.Current.CopyAndAddChild(ProductRecordResult.Current)
                End If
            End If
            ' This condition is also part of the test above, so ProductRecordDocument is always
            ' set when this block runs.
            If SKU = "" And ItemID <> "" Then
                ' Takes the SKU from the item-specifics pair named SKU. The predicate writes ns1
                ' directly, which is the value of NamespacePrefix.
                SKU = ProductRecordDocument.GetValue("/" + NamespacePrefix + ":GetItemResponse/" + NamespacePrefix + ":Item/" + NamespacePrefix + ":ItemSpecifics/" + NamespacePrefix + ":NameValueList[ns1:Name='SKU']/" + NamespacePrefix + ":Value")
                Dim Itr2 As XPathNodeIterator = Parser.Select(Itr.Current, NamespacePrefix + ":SKU")
                Dim SkuNode As XmlNode
                If Itr2.MoveNext Then
                    SkuNode = Itr2.Current.GetNode
                Else
                    Dim ItemNode = Itr.Current.GetNode
                    ' The new element is created in the Trading namespace so later ns1:SKU
                    ' selections find it. It is added as the last child of Item.
                    SkuNode = Parser.Doc.CreateElement("SKU", NamespaceURI)
                    ItemNode.AppendChild(SkuNode)
                End If
                SkuNode.InnerText = SKU
            End If
            RequestNumber += 1
        Loop
        Return Parser.Doc.OuterXml
    End Function

    ''' <summary>
    ''' Missing bounds default to an early fixed start and to one day ahead of now, and both are
    ''' sent in UTC. Pages hold 100 orders, and each page is saved after SKU enrichment as
    ''' basename-partial-N.xml. The loop stops on the first page whose reply lacks HasMoreOrders.
    ''' </summary>
    Public Sub DownloadOrders( _
        ByVal StartOrderDate As DateTime?, _
        ByVal EndOrderDate As DateTime?, _
        ByVal OutBasename As String _
    ) Implements IDownloadOrdersByDateRange.DownloadOrders
        If Not StartOrderDate.HasValue Then StartOrderDate = New DateTime(1980, 1, 1)
        If Not EndOrderDate.HasValue Then EndOrderDate = Now.AddDays(1)
        Dim PageNumber = 1
        Do
            Dim Request As String = _
                  "<?xml version=""1.0"" encoding=""utf-8""?>" _
                + "<GetOrdersRequest xmlns=""urn:ebay:apis:eBLBaseComponents"">" _
                + "  <RequesterCredentials>" _
                + "    <eBayAuthToken>" + Common.EscapeHTML(m_State.Template.GetOption("Source", "Token")) + "</eBayAuthToken>" _
                + "  </RequesterCredentials>" _
                + "  <CreateTimeFrom>" + StartOrderDate.Value.ToUniversalTime.ToString(DateTimeFormat) + "</CreateTimeFrom>" _
                + "  <CreateTimeTo>" + EndOrderDate.Value.ToUniversalTime.ToString(DateTimeFormat) + "</CreateTimeTo>" _
                + "  <Pagination>" _
                + "    <EntriesPerPage>100</EntriesPerPage>" _
                + "    <PageNumber>" & PageNumber & "</PageNumber>" _
                + "  </Pagination>" _
                + "</GetOrdersRequest>"
            Dim OutFilename = OutBasename & "-partial-" & PageNumber
            Dim Result = PostRequest(Request, OutFilename, CreateHeaders("GetOrders"))

            ' Passing OutFilename makes product files nest under the page, e.g.
            ' basename-partial-2-product-1.xml.
            Dim Response As String = GetSKUs(Result.Response, OutFilename)
            m_State.WriteFile(OutFilename + ".xml", Response)

            If Not Result.HasMoreOrders Then Exit Do
            PageNumber += 1
        Loop
    End Sub

    Public Sub DownloadOrders( _
        ByVal OrderNumbers As List(Of String), _
        ByVal OutBasename As String _
    ) Implements IDownloadOrders.DownloadOrders
        ' An empty list sends nothing. Otherwise each ID is escaped and joined, e.g. {"A","B"}
        ' becomes <OrderID>A</OrderID><OrderID>B</OrderID>. Paging works as in the date-range
        ' overload.
        If OrderNumbers.Count = 0 Then Return

        Dim PageNumber = 1
        Dim Request As String
        Do
            Request = _
                  "<?xml version=""1.0"" encoding=""utf-8""?>" _
                + "<GetOrdersRequest xmlns=""urn:ebay:apis:eBLBaseComponents"">" _
                + "  <RequesterCredentials>" _
                + "    <eBayAuthToken>" + Common.EscapeHTML(m_State.Template.GetOption("Source", "Token")) + "</eBayAuthToken>" _
                + "  </RequesterCredentials>" _
                + "  <OrderIDArray>" _
                + "    <OrderID>" + Join(OrderNumbers.ToArray.Map(AddressOf Common.EscapeHTML), "</OrderID><OrderID>") + "</OrderID>" _
                + "  </OrderIDArray>" _
                + "  <Pagination>" _
                + "    <EntriesPerPage>100</EntriesPerPage>" _
                + "    <PageNumber>" & PageNumber & "</PageNumber>" _
                + "  </Pagination>" _
                + "</GetOrdersRequest>"

            Dim OutFilename = OutBasename & "-partial-" & PageNumber
            Dim Result = PostRequest(Request, OutFilename, CreateHeaders("GetOrders"))

            Dim Response As String = GetSKUs(Result.Response, OutFilename)
            m_State.WriteFile(OutFilename + ".xml", Response)

            If Not Result.HasMoreOrders Then Exit Do
            PageNumber += 1
        Loop
    End Sub

    ''' <summary>
    ''' Drops fractions and clamps negatives to zero. Example: 3.7 gives "3" and -2 gives "0".
    ''' </summary>
    Private Function QtyToString(ByVal Qty As Decimal) As String
        Return Math.Max(Math.Floor(Qty), 0).ToString("F0")
    End Function

    ''' <summary>
    ''' Sends stock quantities with ReviseInventoryStatus, and nothing when the table is empty. The
    ''' Inventory options choose the identifiers: ExportByItemID alone sends the SKU column as
    ''' ItemID. Neither option sends it as SKU. ExportItemIDAndSKU with SKU2 different from SKU
    ''' sends both, with the SKU column as ItemID and SKU2 as SKU.
    ''' </summary>
    Public Sub UploadInventory(ByVal ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
        Dim Request As New StringBuilder
        Dim BatchCount = 0
        Dim n = 0
        If ProductAvailability.Rows.Count = 0 Then Exit Sub

        Dim ExportByItemID = Common.CBoolean(m_State.Template.GetOption("Inventory", "ExportByItemID"))
        Dim ExportItemIDAndSKU = Common.CBoolean(m_State.Template.GetOption("Inventory", "ExportItemIDAndSKU"))
        Dim SkuNotes = ""
        For i = 0 To ProductAvailability.Rows.Count - 1
            Dim InventoryRow = ProductAvailability.Rows(i)
            ' The header, with the token, is written at the start of each batch, and the note text
            ' starts empty for that batch.
            If BatchCount = 0 Then
                Request.Append( _
                      "<?xml version=""1.0"" encoding=""utf-8""?>" _
                    + "<ReviseInventoryStatusRequest xmlns=""urn:ebay:apis:eBLBaseComponents"">" _
                    + "  <RequesterCredentials>" _
                    + "    <eBayAuthToken>" + Common.EscapeHTML(m_State.Template.GetOption("Source", "Token"), False) + "</eBayAuthToken>" _
                    + "  </RequesterCredentials>" _
                )
                SkuNotes = ""
            End If
            Dim SKU = Common.DefaultIfNull(InventoryRow("SKU"), "")
            Dim SKU2 = Common.DefaultIfNull(InventoryRow("SKU2"), "")
            Dim SkuDifferent = SKU <> SKU2
            Dim UseSKU2 = ExportItemIDAndSKU AndAlso SkuDifferent
            Dim IncludeItemID = ExportByItemID OrElse UseSKU2
            Dim IncludeSKU = Not ExportByItemID OrElse UseSKU2

            Dim ItemIDInNote = SKU
            Dim SKUInNote = If(UseSKU2, SKU2, SKU)
            ' Builds the text added to log notes for this post, e.g. " (Item ID = 123)" when only
            ' ExportByItemID is set.
            SkuNotes = SkuNotes & (If(SkuNotes <> "", SkuNotes, "")) & " (" & (If(ExportByItemID, "Item ID = " & ItemIDInNote, "")) & (If(UseSKU2, ", ", "")) & (If(IncludeSKU, "Custom Label = " & SKUInNote, "")) & ")"
            Request.Append( _
                  "  <InventoryStatus>" _
                + (If(IncludeItemID, _
                    "    <ItemID>" + Common.EscapeHTML(ItemIDInNote, False) + "</ItemID>", "") _
                  ) _
                + "    <Quantity>" + QtyToString(Common.CDec2(InventoryRow("Quantity"))) + "</Quantity>" _
                + (If(IncludeSKU, _
                    "    <SKU>" + Common.EscapeHTML(SKUInNote, False) + "</SKU>", "") _
                  ) _
                + "  </InventoryStatus>" _
            )
            ' Anything Mod 1 is 0, so every row closes its request at once and each item is posted
            ' on its own.
            BatchCount = (BatchCount + 1) Mod 1
            If (BatchCount = 0) OrElse (i = ProductAvailability.Rows.Count - 1) Then
                Request.Append( _
                    "</ReviseInventoryStatusRequest>" _
                )
                n += 1
                ' Errors are logged as warnings with the item note and never thrown, so a rejected
                ' item does not stop the rest; numbering gives upload_inventory_1, _2 and so on.
                Dim Result = PostRequest(Request.ToString, "upload_inventory_" & n, CreateHeaders("ReviseInventoryStatus"), False, Log.EntryType.WarningNote, SkuNotes)
                SkuNotes = ""
                Request.Clear()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Posts one CompleteSale per visible package after packages with no contents are hidden,
    ''' marking each order paid and shipped with its tracking number. Packages with carrier GSP are
    ''' sent first, then all others. NumPosts runs across both passes, so shipment numbers continue
    ''' between them.
    ''' </summary>
    Public Sub UploadShipments( _
        ByVal TrackingNumbers As TrackingNumbers _
    ) Implements IUploadShipments.UploadShipments
        TrackingNumbers.HideShipmentsWithEmptyPackages(m_State)
        Dim OrderLineItems As DataRowView()
        Dim NumPosts As Integer = 1
        Dim filteredView As New DataView(TrackingNumbers.Packages, _
               "Carrier = 'GSP' AND (Hidden = 0 OR Hidden IS NULL)", "", DataViewRowState.CurrentRows)
        Dim rowView As DataRowView
        For Each rowView In filteredView
            Dim note As String
            ' The note is built inside Try so that a missing column leaves it empty instead of
            ' stopping the upload.
            Try
                note = " (Order '" + Common.CStr2(rowView("OrderNumber")) _
                     + "', Web Order '" + Common.CStr2(rowView("WebOrderNumber")) _
                     + "', Shipment '" + Common.CStr2(rowView("ShipmentNumber")) _
                     + ", Package '" + Common.CStr2(rowView("PackageID")) _
                     + ", Tracking # '" + Common.CStr2(rowView("TrackingNumber")) _
                     + "')"
            Catch ex As Exception
                note = ""
            End Try
            Dim WebOrderNumber As String = Common.CStr2(rowView("WebOrderID"))
            ' For GSP packages the web order number serves when WebOrderID is empty; a package
            ' with neither is skipped.
            If WebOrderNumber = "" Then WebOrderNumber = Common.CStr2(rowView("WebOrderNumber"))
            If WebOrderNumber <> "" Then
                Dim Request As StringBuilder = New StringBuilder()
                Request.Append("<?xml version=""1.0"" encoding=""utf-8""?><CompleteSaleRequest xmlns=""urn:ebay:apis:eBLBaseComponents"">" & "  <RequesterCredentials>" & "    <eBayAuthToken>" & Common.EscapeHTML(m_State.Template.GetOption("Source", "Token"), False) & "</eBayAuthToken>" & "  </RequesterCredentials>")
                Request.Append("  <OrderID>" & Common.EscapeHTML(WebOrderNumber, False) & "</OrderID>")
                Request.Append("  <Paid>true</Paid>")
                Request.Append("  <Shipment>")
                Request.Append("    <ShipmentTrackingDetails>")
                Request.Append("      <ShipmentLineItem>")
                OrderLineItems = TrackingNumbers.FindItemsByPackage(rowView)
                For Each LineItem In OrderLineItems
                    Dim WebOrderLineID = Common.CStr2(LineItem("WebOrderLineID"))
                    ' Line items with no web line ID are left out of the shipment.
                    If WebOrderLineID = "" Then Continue For
                    Dim webOrderLineIdParts As String() = Split(WebOrderLineID, "-")
                    ' Growing the array to two elements keeps index 1 valid for an ID without a
                    ' hyphen, e.g. "123" becomes {"123", Nothing}.
                    ReDim Preserve webOrderLineIdParts(1)
                    Dim WebOrderLineItemID As String = webOrderLineIdParts(0)
                    Dim WebOrderTransactionID As String = webOrderLineIdParts(1)
                    Request.Append("        <LineItem>" & _
                                   "          <Description>" & Common.EscapeHTML(Common.CStr2(LineItem("Description")), False) & "</Description>" & _
                                   "          <OrderLineItemID>" & Common.EscapeHTML(WebOrderLineID, False) & "</OrderLineItemID>" & _
                                   "          <Quantity>" & Math.Floor(Common.CDec2(LineItem("Quantity"))).ToString("F0") & "</Quantity>" & _
                                   "        </LineItem>")
                Next
                Request.Append("      </ShipmentLineItem>")
                ' A null tracking number or carrier is sent as an empty element.
                Request.Append("      <ShipmentTrackingNumber>" & Common.EscapeHTML(Common.DefaultIfNull(rowView("TrackingNumber"), ""), False) & "</ShipmentTrackingNumber>" & "      <ShippingCarrierUsed>" & Common.EscapeHTML(Common.DefaultIfNull(rowView("Carrier"), ""), False) & "</ShippingCarrierUsed>" & "    </ShipmentTrackingDetails>")
                Request.Append("  </Shipment>")
                Request.Append("  <Shipped>true</Shipped>")
                Request.Append("</CompleteSaleRequest>")
                ' Failures are logged as warnings with the package note, so one rejected package
                ' does not stop the others.
                Dim Result = PostRequest(Request.ToString, "upload_shipment-" & NumPosts, CreateHeaders("CompleteSale"), False, Log.EntryType.WarningNote, note)
                NumPosts += 1
                ' The note about a missing tracking number is logged after the post, which has
                ' already gone out with an empty tracking number.
                If (IsDBNull(rowView("TrackingNumber"))) Then
                    m_State.Log.LogNote("Tracking number is not present", Log.EntryType.WarningNote)
                End If
            End If
        Next
        ' Second pass over all non-GSP packages that are not hidden.
        filteredView = New DataView(TrackingNumbers.Packages, _
               "Carrier <> 'GSP' AND (Hidden = 0 OR Hidden IS NULL)", "", DataViewRowState.CurrentRows)
        For Each rowView In filteredView
            Dim note As String
            Try
                note = " (Order '" + Common.CStr2(rowView("OrderNumber")) _
                     + "', Web Order '" + Common.CStr2(rowView("WebOrderNumber")) _
                     + "', Shipment '" + Common.CStr2(rowView("ShipmentNumber")) _
                     + ", Package '" + Common.CStr2(rowView("PackageID")) _
                     + ", Tracking # '" + Common.CStr2(rowView("TrackingNumber")) _
                     + "')"
            Catch ex As Exception
                note = ""
            End Try
            ' Unlike the GSP pass, there is no fallback to WebOrderNumber, so only packages with a
            ' WebOrderID are sent.
            Dim WebOrderNumber As String = Common.CStr2(rowView("WebOrderID"))
            If WebOrderNumber <> "" Then
                Dim Request As StringBuilder = New StringBuilder()
                Request.Append("<?xml version=""1.0"" encoding=""utf-8""?><CompleteSaleRequest xmlns=""urn:ebay:apis:eBLBaseComponents"">" & "  <RequesterCredentials>" & "    <eBayAuthToken>" & Common.EscapeHTML(m_State.Template.GetOption("Source", "Token"), False) & "</eBayAuthToken>" & "  </RequesterCredentials>")
                Request.Append("  <OrderID>" & Common.EscapeHTML(WebOrderNumber, False) & "</OrderID>")
                Request.Append("  <Paid>true</Paid>")
                Request.Append("  <Shipment>")
                Request.Append("    <ShipmentTrackingDetails>")
                Request.Append("      <ShipmentLineItem>")
                OrderLineItems = TrackingNumbers.FindItemsByPackage(rowView)
                For Each LineItem In OrderLineItems
                    Dim WebOrderLineID = Common.CStr2(LineItem("WebOrderLineID"))
                    If WebOrderLineID = "" Then Continue For
                    Dim webOrderLineIdParts As String() = Split(WebOrderLineID, "-")
                    ReDim Preserve webOrderLineIdParts(1)
                    Dim WebOrderLineItemID As String = webOrderLineIdParts(0)
                    Dim WebOrderTransactionID As String = webOrderLineIdParts(1)
                    Request.Append("        <LineItem>" & _
                                   "          <Description>" & Common.EscapeHTML(Common.CStr2(LineItem("Description")), False) & "</Description>" & _
                                   "          <OrderLineItemID>" & Common.EscapeHTML(WebOrderLineID, False) & "</OrderLineItemID>" & _
                                   "          <Quantity>" & Math.Floor(Common.CDec2(LineItem("Quantity"))).ToString("F0") & "</Quantity>" & _
                                   "        </LineItem>")
                Next
                Request.Append("      </ShipmentLineItem>")
                Request.Append("      <ShipmentTrackingNumber>" & Common.EscapeHTML(Common.DefaultIfNull(rowView("TrackingNumber"), ""), False) & "</ShipmentTrackingNumber>" & "      <ShippingCarrierUsed>" & Common.EscapeHTML(Common.DefaultIfNull(rowView("Carrier"), ""), False) & "</ShippingCarrierUsed>" & "    </ShipmentTrackingDetails>")
                Request.Append("  </Shipment>")
                Request.Append("  <Shipped>true</Shipped>")
                Request.Append("</CompleteSaleRequest>")

                Dim Result = PostRequest(Request.ToString, "upload_shipment-" & NumPosts, CreateHeaders("CompleteSale"), False, Log.EntryType.WarningNote, note)
                NumPosts += 1
                If (IsDBNull(rowView("TrackingNumber"))) Then
                    m_State.Log.LogNote("Tracking number is not present", Log.EntryType.WarningNote)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' A stored token counts as authorized without any call to eBay. A stored session ID is then
    ''' tried through FetchToken. Otherwise a new session ID is requested and saved, the sign-in URL
    ''' is logged, and False is returned; after the user signs in, the next run completes through
    ''' FetchToken.
    ''' </summary>
    Public Function IsAuthorized() As Boolean Implements IAuthorization.IsAuthorized
        Dim Token As String = m_State.Template.GetOption("Source", "Token")
        Dim SessionID As String = m_State.Template.GetOption("Source", "SessionID")
        If Token <> "" Then Return True
        If SessionID <> "" AndAlso FetchToken() Then Return True
        SessionID = GetSessionID()
        m_State.Template.SetOption("Source", "SessionID", SessionID)
        m_State.Template.Update(m_State.Session)
        m_State.Log.LogNote("To sync, authorize this application by loading the below URL in a web browser (or double-clicking link) and follow instructions.  Then run Sync again.", Log.EntryType.InformationNote)
        ' Builds the sign-in address on the sandbox or production host, with RuName and the
        ' session ID URL-escaped as query values.
        m_State.Log.LogNote(New Uri(New Uri(If(IsSandbox(), "https://signin.sandbox.ebay.com/", "https://signin.ebay.com/")), "/ws/eBayISAPI.dll").ToString() _
            + "?SignIn&runame=" + Common.EscapeURL(RuName) _
            + "&SessID=" + Common.EscapeURL(SessionID) _
            , Log.EntryType.InformationNote)
        Return False
    End Function
End Class
End Namespace
