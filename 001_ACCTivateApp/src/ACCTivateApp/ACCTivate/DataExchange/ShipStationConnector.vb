' Connects the Acctivate data exchange to the ShipStation REST API. It downloads customers,
' orders, fulfillments, shipments and carrier/service codes, and uploads ready-to-ship orders.
' Every call goes through PerformRequest, which sends the request through the shared XmlRpc helper
' with the template's credentials. PerformRequest turns HTTP and in-body errors into exceptions,
' sleeps and retries on rate limits, and returns the JSON as a JsonParser queried with paths under
' /root. Date-range downloads walk pages, writing one "-partial-N.xml" file per page until
' MorePages reports the last one. Dates are converted between local time and Pacific time, and
' Cancel sets a flag that CancelCheck turns into an exception before each request attempt.
Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Class ShipStationConnector
		Inherits ShoppingCartConnector
        Implements IDownloadCustomer
        Implements IDownloadOrder
        Implements IDownloadOrderByID
        Implements IDownloadOrdersByDateRange
        Implements IDownloadFulfillmentsByDateRange
        Implements IDownloadShipmentsByDateRange
        Implements IUploadReadyToShipOrders
		Implements IDownloadCodes

		''' <summary>
		''' Pairs an error message with the orderKey returned for the failing item.
		''' UploadReadyToShipOrders groups these by that key to decide which rows stay unexported.
		''' </summary>
		Public Class ShipStationError
			Public ErrorMessage As String
			''' <summary>
			''' Filled from the response's orderKey, not a bare GUID. It can carry the "-N" package
			''' suffix that AppendOrder adds.
			''' </summary>
			Public GUIDOrder As String
			Public Sub New(ErrorMessage As String, GUIDOrder As String)
				Me.ErrorMessage = ErrorMessage
				Me.GUIDOrder = GUIDOrder
			End Sub 'New
		End Class 'ShipStationError

		''' <summary>
		''' Extra headers handed to every XmlRpc request made by this connector.
		''' </summary>
		Protected m_Headers As New Dictionary(Of String, String)
		Protected m_XmlRpc As New XmlRpc
		''' <summary>
		''' Code translator loaded with this template's mappings; ToOther uses it to turn Acctivate
		''' carrier and service IDs into ShipStation codes.
		''' </summary>
		Protected m_Codes As CodeConverter
		''' <summary>
		''' Set by Cancel and polled by CancelCheck. Nothing here resets it, so after a cancel every
		''' later request attempt throws.
		''' </summary>
		Protected m_Cancelled As Boolean
		''' <summary>
		''' Shared cache of the Pacific zone, filled on first use by PSTPDT and then reused by all
		''' instances.
		''' </summary>
		Protected Shared m_PSTPDT As TimeZoneInfo

		Public Sub New(ByVal State As ConnectorState)
			MyBase.New(State)
			' The converter is created for the session user, then given the template so that
			' ToOther can resolve this template's code mappings.
			m_Codes = New CodeConverter(State.Session.User)
			m_Codes.AddTemplate(State.Template)
		End Sub 'New

		''' <summary>
		''' Appends Postfix, such as "/orders?page=2", to the template's base URL.
		''' </summary>
		Protected Function Url(ByVal Postfix As String) As String
			Return m_State.Template.AppendUrl(Postfix)
		End Function 'Url

        ''' <summary>
        ''' GET shorthand with an empty body and no content type; it takes the same retry and error
        ''' handling as the full overload.
        ''' </summary>
        Protected Function PerformRequest(ByVal Url As String, ByVal Name As String, ByVal Ignore404 As Boolean, Optional ByVal Errors As List(Of ShipStationError) = Nothing) As JsonParser
            Return PerformRequest(Url, "GET", "", Name, "", Ignore404, Errors)
        End Function

        ''' <summary>
        ''' Tries ShipStation's JSON error shape first: Message, plus the first ModelState entry's
        ''' key and text, returned as "Message  Description (key)". If the body doesn't parse, or
        ''' all three parts are empty, it falls back to a content-type tag and the raw body cut to
        ''' 100 characters.
        ''' </summary>
        Protected Function FormatErrorResponse(Response As String, ResponseHeaders As System.Net.WebHeaderCollection, StatusCode As Integer) As String
            Dim ContentType As String = Me.GetResponseHeaderValue(ResponseHeaders, "Content-Type")
            Try
                Dim Parser As New JsonParser(Response)
                ' Registers the "i" prefix that the two ModelState queries below rely on.
                Parser.Namespaces.AddNamespace("i", "item")
                Dim msg As String = Parser.GetValue("/root/Message")
                Dim msgType As String = Parser.GetValue("/root/ModelState/i:item/@item")
                Dim Description As String = Parser.GetValue("/root/ModelState/i:item/item")
                ' A single non-empty part is enough to use this form; for example, only a Message
                ' gives "Message   ()".
                If (msg <> "" OrElse Description <> "") OrElse msgType <> "" Then
                    Return msg & "  " & Description & " (" & msgType & ")"
                End If
            Catch ex As Exception
            End Try
            ' Any parse failure above was swallowed, so an error text is still produced from the
            ' raw response.
            Dim Formatted As String = ""
            ' Plain text gets no tag, and unknown or missing content types also fall through with
            ' no tag.
            If ContentType = "text/plain" Then
            ElseIf ContentType = "application/json" Then
                Formatted = "(json) "
            ElseIf Common.IsIn(ContentType, "text/xml", "application/xml") Then
                Formatted = "(xml) "
            ElseIf Common.IsIn(ContentType, "text/html", "application/xhtml+xml") Then
                Formatted = "(html) "
            End If
            Return Formatted & Common.Ellipsis(Response, 100)
        End Function

        ''' <summary>
        ''' Returns the first value of the named header, or Nothing when there is no header
        ''' collection or the header is absent.
        ''' </summary>
        Protected Function GetResponseHeaderValue(ResponseHeaders As System.Net.WebHeaderCollection, ValueName As String) As String
            If ResponseHeaders IsNot Nothing Then
                Dim Values As String() = ResponseHeaders.GetValues(ValueName)
                If Values IsNot Nothing AndAlso Values.Length > 0 Then
                    Return Values(0)
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Each pass checks for cancellation and sends the request. It then throws on 400, 401,
        ''' 500, 502, 503 and 504, and throws if the body is not JSON. When hasErrors is set it logs
        ''' and collects per-item errors, sleeps and repeats on rate limiting, and throws on any
        ''' other top-level message. It returns the parser on 200, 201, 204, or on 404 when
        ''' Ignore404 is set.
        ''' </summary>
        Protected Function PerformRequest(ByVal Url As String, ByVal Method As String, ByVal Request As String, ByVal Name As String, ByVal ContentType As String, ByVal Ignore404 As Boolean, Optional ByVal Errors As List(Of ShipStationError) = Nothing) As JsonParser
            Dim Response As String
            Dim Parser As JsonParser = Nothing
            ' Left only by Exit While on success or by an exception; a rate-limited response goes
            ' around again.
            While True ' we are going to retry when hitting a rate limit
                ' Runs before every attempt, including after a rate-limit sleep, so a cancel takes
                ' effect between retries.
                CancelCheck()
                Dim StatusCode As Integer = 0
                Dim ResponseHeaders As System.Net.WebHeaderCollection = Nothing
                ' StatusCode and ResponseHeaders start as 0 and Nothing and are filled in by this
                ' call. The template's username and password go along with each request.
                Response = m_XmlRpc.PerformRequest(Url, Method, Request, m_State.TempDirectory, Name, m_State.Template.WriteLog, ContentType, m_Headers, m_State.Template.Username, m_State.Template.Password, True, StatusCode, ResponseHeaders)
                ' These statuses are fatal before the body is parsed. 429 is not among them, so it
                ' reaches the rate-limit branch below.
                If StatusCode = 400 Then
                    Throw New ACCTivateHttpRequestException("ShipStation returned an error: " & FormatErrorResponse(Response, ResponseHeaders, StatusCode), StatusCode)
                ElseIf StatusCode = 401 Then
                    Throw New ACCTivateHttpRequestException("ShipStation returned an authentication error: " & FormatErrorResponse(Response, ResponseHeaders, StatusCode), StatusCode)
                ElseIf StatusCode = 500 Then
                    Throw New ACCTivateHttpRequestException("ShipStation returned an Internal Server Error: " & FormatErrorResponse(Response, ResponseHeaders, StatusCode), StatusCode)
                ElseIf StatusCode = 502 Then
                    Throw New ACCTivateHttpRequestException("ShipStation returned a Bad Gateway error: " & FormatErrorResponse(Response, ResponseHeaders, StatusCode), StatusCode)
                ElseIf StatusCode = 503 Then
                    Throw New ACCTivateHttpRequestException("ShipStation returned a Service Unavailable error: " & FormatErrorResponse(Response, ResponseHeaders, StatusCode), StatusCode)
                ElseIf StatusCode = 504 Then
                    Throw New ACCTivateHttpRequestException("ShipStation returned a Gateway Timeout error (typically caused by requests or responses containing too much data): " & FormatErrorResponse(Response, ResponseHeaders, StatusCode), StatusCode)
                End If

                ' A body that is not valid JSON is an error even with status 200, since every path
                ' past here needs a parser.
                Try
                    Parser = New JsonParser(Response)
                Catch ex As Exception
                    Throw New ACCTivateHttpRequestException("ShipStation returned an unexpected response: " & FormatErrorResponse(Response, ResponseHeaders, StatusCode), StatusCode)
                End Try

                ' Built once for the messages below; for example, a 404 gives its description
                ' followed by " (404)".
                Dim innerStatusDescription As String = XmlRpc.GetStatusCodeDescription(StatusCode) & " (" & StatusCode & ")"

                ' Batch responses such as createorders carry this flag; it is read with a default
                ' of False.
                Dim isError As Boolean = Common.CBoolean(Parser.GetValue("/root/hasErrors"), False, False)

                ' Per-item errors are logged and collected but don't throw. The request as a whole
                ' can still succeed, which lets the other items in a batch be marked exported.
                If isError Then
                    Dim orders = Parser.Select("/root/results/item")
                    While orders.MoveNext()
                        Dim errorMessage = Parser.GetXPathValue(orders.Current, "errorMessage")
                        ' Items without an errorMessage succeeded and are skipped.
                        If errorMessage <> "" Then
                            Dim errorOrderNumber = Parser.GetXPathValue(orders.Current, "orderNumber")
                            Dim errorOrderKey = Parser.GetXPathValue(orders.Current, "orderKey")
                            State.Log.LogNote("Error returned from ShipStation: " & errorMessage & If(errorOrderNumber <> "", ", Acctivate Order Number: " & errorOrderNumber, ""), Log.EntryType.ErrorNote, False, Nothing, False)
                            ' Callers that pass no list still get the log entries.
                            If Errors IsNot Nothing Then
                                Errors.Add(New ShipStationError(errorMessage, errorOrderKey))
                            End If
                        End If
                    End While
                End If

                ' A top-level message marks an error even when the HTTP status was not one of the
                ' fatal codes above.
                Dim r As String = Parser.GetValue("/root/message")
                ' For a rate limit, it waits the number of seconds in X-Rate-Limit-Reset plus one,
                ' then retries. A header of "7" sleeps 8 seconds; a missing or unparseable header
                ' becomes 60, so it sleeps 61.
                If r = "Too Many Requests" OrElse StatusCode = 429 Then
                    Dim Values As String()
                    Values = ResponseHeaders.GetValues("X-Rate-Limit-Reset")
                    Dim resetTime As Integer = If(Values IsNot Nothing AndAlso UBound(Values) >= 0, Common.CInt2(Values(0), -1), New Integer?(-1)).Value
                    If resetTime < 0 Then
                        resetTime = 60
                    End If

                    Threading.Thread.Sleep(TimeSpan.FromSeconds(resetTime + 1))

                ElseIf r <> "" Then
                    ' Any other top-level message aborts, with the HTTP status description
                    ' appended.
                    Throw New ACCTivateException("Error returned from ShipStation: " & r & ", http status: " & innerStatusDescription)
                ElseIf StatusCode = 200 OrElse StatusCode = 201 Then
                    Exit While ' success
                ElseIf Ignore404 AndAlso StatusCode = 404 Then
                    Exit While ' success
                ElseIf StatusCode = 204 Then
                    Exit While ' success
                Else
                    ' Any remaining status, such as 403 or 302, is fatal.
                    Throw New ACCTivateException("Http status returned from ShipStation: " & innerStatusDescription)
                End If
            End While
            Return Parser
        End Function

        ''' <summary>
        ''' Fetches one customer by ID; a 404 is tolerated and its body is still written to
        ''' OutBasename.xml.
        ''' </summary>
        Public Sub DownloadCustomer(ByVal CustomerID As String, ByVal OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
            Dim Parser As JsonParser = PerformRequest(Url("/customers/" & Common.EscapeURL(CustomerID)), OutBasename, True)
            If Parser IsNot Nothing Then
                m_State.WriteFile(OutBasename & ".xml", Parser.PrettyPrint)
            End If
        End Sub

        Public Sub DownloadOrder(ByVal OrderNumber As String, ByVal OutBasename As String) Implements IDownloadOrder.DownloadOrder
            ' Filters by order number through the query string, so the response is a list.
            ' DownloadOrderByID, by contrast, addresses one order by its ShipStation ID in the
            ' path.
            Dim Parser As JsonParser = PerformRequest(Url("/orders?orderNumber=" & Common.EscapeURL(OrderNumber)), OutBasename, True)
            If Parser IsNot Nothing Then
                m_State.WriteFile(OutBasename & ".xml", Parser.PrettyPrint)
            End If
        End Sub

        Public Sub DownloadOrderByID(ByVal OrderID As String, ByVal OutBasename As String) Implements IDownloadOrderByID.DownloadOrder
            Dim Parser As JsonParser = PerformRequest(Url("/orders/" & Common.EscapeURL(OrderID)), OutBasename, True)
            If Parser IsNot Nothing Then
                m_State.WriteFile(OutBasename & ".xml", Parser.PrettyPrint)
            End If
        End Sub

        ''' <summary>
        ''' Read from the template's Source/StoreID option; when it is empty, DownloadOrders sends
        ''' no store filter.
        ''' </summary>
        Protected ReadOnly Property StoreID As String
            Get
                Return m_State.Template.GetOption("Source", "StoreID")
            End Get
        End Property

        ''' <summary>
        ''' Requests pages from 1 upward with the same filters, saving each as
        ''' OutBasename-partial-N.xml, while MorePages reports more pages.
        ''' </summary>
        Public Sub DownloadOrders(ByVal StartOrderDate As Nullable(Of Date), ByVal EndOrderDate As Nullable(Of Date), ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
            Dim Params As String = ""
            Dim page As Integer = 1
            Dim Parser As JsonParser
            Do
                ' Rebuilt on each pass; only the page number changes between requests.
                Params = ""
                If StartOrderDate.HasValue Then
                    ' FormatDate converts the local date to Pacific time before formatting it.
                    Params &= "&createDateStart=" & Common.EscapeURL(FormatDate(StartOrderDate))
                End If
                If EndOrderDate.HasValue Then
                    Params &= "&createDateEnd=" & Common.EscapeURL(FormatDate(EndOrderDate))
                End If
                If StoreID <> "" Then
                    Params &= "&storeId=" & Common.EscapeURL(StoreID)
                End If
                Params &= "&page=" & page
                ' Always true because page is appended. Mid drops the leading "&", so
                ' "&storeId=5&page=1" becomes "?storeId=5&page=1".
                If Params.Length > 0 Then
                    Params = "?" & Mid(Params, 2)
                End If

                Parser = PerformRequest(Url("/orders" & Params), OutBasename & "-partial-" & page, True)
                If Parser Is Nothing Then
                    Exit Sub
                End If
                m_State.WriteFile(OutBasename & "-partial-" & page & ".xml", Parser.PrettyPrint)
                page += 1
            Loop While Me.MorePages(Parser) <> 0
        End Sub

        ''' <summary>
        ''' Compares the response's Page and Pages fields. CInt(True) is -1 and CInt(False) is 0,
        ''' which is why callers test for &lt;&gt; 0. Page 2 of 3 gives -1 and the loop continues;
        ''' page 3 of 3 gives 0. Missing fields read as 0 and stop the loop.
        ''' </summary>
        Protected Function MorePages(Parser As JsonParser) As Integer
            Dim pageNo As Integer = Common.CInt2(Parser.GetValue("/root/Page"), 0).Value, pages As Integer = Common.CInt2(Parser.GetValue("/root/Pages"), 0).Value
            Return CInt(pageNo < pages)
        End Function

        ''' <summary>
        ''' Same paging scheme as DownloadOrders, against /fulfillments and without a store filter.
        ''' </summary>
        Public Sub DownloadFulfillmentsByDateRange(ByVal StartDate As Date?, ByVal EndDate As Date?, ByVal OutBasename As String) Implements IDownloadFulfillmentsByDateRange.DownloadFulfillmentsByDateRange
            Dim Params As String = ""
            Dim page As Integer = 1
            Dim Parser As JsonParser
            Do
                Params = ""
                If StartDate.HasValue Then
                    Params += "&createDateStart=" & Common.EscapeURL(FormatDate(StartDate))
                End If
                If EndDate.HasValue Then
                    Params += "&createDateEnd=" & Common.EscapeURL(FormatDate(EndDate))
                End If
                Params &= "&page=" & page
                If Params.Length > 0 Then
                    Params = "?" & Mid(Params, 2)
                End If

                Parser = PerformRequest(Url("/fulfillments" & Params), OutBasename & "-partial-" & page, True)
                If Parser Is Nothing Then
                    Exit Sub
                End If
                m_State.WriteFile(OutBasename & "-partial-" & page & ".xml", Parser.PrettyPrint)
                page += 1
            Loop While Me.MorePages(Parser) <> 0
        End Sub

        ''' <summary>
        ''' Same paging scheme, against /shipments.
        ''' </summary>
        Public Sub DownloadShipmentsByDateRange(ByVal StartDate As Date?, ByVal EndDate As Date?, ByVal OutBasename As String) Implements IDownloadShipmentsByDateRange.DownloadShipmentsByDateRange
            Dim Params As String = ""
            Dim page As Integer = 1
            Dim Parser As JsonParser
            Do
                Params = ""
                If StartDate.HasValue Then
                    Params += "&createDateStart=" & Common.EscapeURL(FormatDate(StartDate))
                End If
                If EndDate.HasValue Then
                    Params += "&createDateEnd=" & Common.EscapeURL(FormatDate(EndDate))
                End If
                ' Asks for shipments without their item lists.
                Params += "&includeShipmentItems=false"
                Params &= "&page=" & page
                If Params.Length > 0 Then
                    Params = "?" & Mid(Params, 2)
                End If

                Parser = PerformRequest(Url("/shipments" & Params), OutBasename & "-partial-" & page, True)
                If Parser Is Nothing Then
                    Exit Sub
                End If
                m_State.WriteFile(OutBasename & "-partial-" & page & ".xml", Parser.PrettyPrint)
                page += 1
            Loop While Me.MorePages(Parser) <> 0
        End Sub

        ''' <summary>
        ''' Throws ACCTivateCancelException once Cancel has run; PerformRequest calls it at the top
        ''' of every attempt.
        ''' </summary>
        Protected Sub CancelCheck()
            If m_Cancelled Then
                Throw New ACCTivateCancelException("Operation was canceled by the user.")
            End If
        End Sub

		''' <summary>
		''' The flag is set before the base call so that a running request loop stops at its next
		''' CancelCheck.
		''' </summary>
		Public Overrides Sub Cancel()
			m_Cancelled = True
			MyBase.Cancel()
		End Sub 'Cancel

		Public Overrides ReadOnly Property WebStoreType() As String
			Get
				Return "ShipStation"
			End Get
		End Property

		Public Overrides ReadOnly Property CultureInfo As Globalization.CultureInfo
			Get
				Return System.Globalization.CultureInfo.InvariantCulture
			End Get
		End Property

		''' <summary>
		''' Seven fractional-second digits and no zone offset; FormatDate and TryParseDate treat
		''' these values as Pacific time.
		''' </summary>
		Public Overrides ReadOnly Property DateTimeFormat As String
			Get
				Return "yyyy'-'MM'-'dd'T'HH':'mm':'ss'.'fffffff"
			End Get
		End Property

        ''' <summary>
        ''' Looked up once by the Windows zone ID, with the IANA ID as the fallback.
        ''' </summary>
        Protected Shared ReadOnly Property PSTPDT As TimeZoneInfo
            Get
                If m_PSTPDT Is Nothing Then
                    Try
                        m_PSTPDT = TimeZoneInfo.FindSystemTimeZoneById("Pacific Standard Time")
                    Catch ex As TimeZoneNotFoundException
                        ' Mono off Windows knows the zone by its IANA ID only.
                        m_PSTPDT = TimeZoneInfo.FindSystemTimeZoneById("America/Los_Angeles")
                    End Try
                End If
                Return m_PSTPDT
            End Get
        End Property

        ''' <summary>
        ''' Nothing passes through as Nothing. TimeZoneInfo.ConvertTime throws ArgumentException
        ''' when the value's Kind conflicts with the source zone, for example a Utc-kind date given
        ''' with the Pacific zone as source.
        ''' </summary>
        Protected Shared Function ConvertTime(ByVal Value As Date?, ByVal SourceTimeZoneInfo As TimeZoneInfo, ByVal DestinationTimeZoneInfo As TimeZoneInfo) As Date?
            If Not Value.HasValue Then
                Return Nothing
            Else
                Return TimeZoneInfo.ConvertTime(Value.Value, SourceTimeZoneInfo, DestinationTimeZoneInfo)
            End If
        End Function

        Public Shared Function LocalToPSTPDT(ByVal Value As Date?) As Date?
            Return ConvertTime(Value, TimeZoneInfo.Local, PSTPDT)
        End Function

        Protected Shared Function PSTPDTToUTC(ByVal Value As Date?) As Date?
            Return ConvertTime(Value, PSTPDT, TimeZoneInfo.Utc)
        End Function

        Protected Shared Function PSTPDTToLocal(ByVal Value As Date?) As Date?
            Return ConvertTime(Value, PSTPDT, TimeZoneInfo.Local)
        End Function

        ''' <summary>
        ''' The local value is shifted to Pacific time and then formatted; a missing value gives an
        ''' empty string, which the download methods never send because they check HasValue first.
        ''' </summary>
        Public Overrides Function FormatDate(ByVal Value As Date?) As String
            If Value.HasValue Then
                Return LocalToPSTPDT(Value).Value.ToString(DateTimeFormat, CultureInfo)
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Strings in the exact format are taken as Pacific time and converted to local. Any other
        ''' string goes to the base parser with no zone conversion.
        ''' </summary>
        Public Overrides Function TryParseDate(ByVal Value As String, ByRef Result As Date) As Boolean
            Dim bResult As Boolean = DateTime.TryParseExact(Value, DateTimeFormat, CultureInfo, Globalization.DateTimeStyles.None, Result)
            If bResult Then
                Result = PSTPDTToLocal(Result).Value
            Else
                bResult = MyBase.TryParseDate(Value, Result)
            End If
            Return bResult
        End Function

        ''' <summary>
        ''' Posts orders to /orders/createorders as JSON arrays of at most 100 and writes each
        ''' response file. A row is stamped exported unless its order key came back with an error.
        ''' For 250 orders, the batches are 100, 100 and 50, numbered 1 to 3 in the file names.
        ''' </summary>
        Public Sub UploadReadyToShipOrders(Progress As ProgressTracker, Orders As OrdersReadyToShip) Implements IUploadReadyToShipOrders.UploadReadyToShipOrders
            Dim i As Integer, page As Integer = 1
            ' i moves forward inside the For loop, once per appended order; an empty Orders sends
            ' nothing.
            Do While i < Orders.Count
                Dim chunk As New System.Text.StringBuilder
                ' For 250 orders with i = 200, this gives Math.Min(100, 50) = 50.
                Dim chunkSize As Integer = Math.Min(100, Orders.Count - i)
                Dim chunkStart As Integer = i
                chunk.Append("[ ")
                For chunkIndex As Integer = 0 To chunkSize - 1
                    If chunkIndex <> 0 Then
                        chunk.Append(", ")
                    End If
                    AppendOrder(chunk, Orders, Orders(chunkStart + chunkIndex))
                    i += 1
                Next
                chunk.Append(" ]")

                ' A fresh list for each batch, so errors from an earlier batch cannot block
                ' stamping in a later one.
                Dim ShipStationErrors As List(Of ShipStationError) = New List(Of ShipStationError)()
                ShipStationErrors.Clear()

                ' Ignore404 is False, so a 404 is fatal here. Per-item failures are collected in
                ' ShipStationErrors instead of being thrown.
                Dim Parser As JsonParser = PerformRequest(Url("/orders/createorders"), "POST", chunk.ToString, "export_ready_to_ship_orders_" & page & "_request", "application/json", False, ShipStationErrors)
                ' Keyed by orderKey; repeated keys are grouped into one list.
                Dim ShipStationErrorLookup As Dictionary(Of String, List(Of ShipStationError)) = ShipStationErrors.ToDictionaryOfLists(Function(X) X.GUIDOrder)

                If Parser IsNot Nothing Then
                    m_State.WriteFile("export_ready_to_ship_orders_" & page & "_response.xml", Parser.PrettyPrint)
                    For chunkIndex As Integer = 0 To chunkSize - 1
                        Dim DataRow As DataRow = Orders(chunkStart + chunkIndex)
                        ' A row is stamped exported only when its order key, built as in
                        ' AppendOrder, is not among the error keys returned for this batch. Rows
                        ' that failed stay unexported.
                        Dim PackageCount As Integer = Common.CInt2(DataRow("PackageCount"))
                        If Not ShipStationErrorLookup.ContainsKey(Common.CStr2(DataRow("GUIDOrder")) & If(PackageCount > 0, "-" & Common.CStr2(PackageCount), "")) Then
                            ' Stamped with the local time in the row; this method does not save
                            ' the row.
                            DataRow("ShipWorkstationExportDate") = Now
                            DataRow("Exported") = True
                        End If
                    Next
                End If
                page += 1
            Loop
        End Sub

        ''' <summary>
        ''' Looks the name up in the company's country table and returns its ISO2 code. An empty
        ''' value stays empty; an unknown one logs a warning and is sent unchanged.
        ''' </summary>
        Private Function CountryToISO2(ByVal Value As String, ByVal OrderNumber As String) As String
            If Value = "" Then
                Return ""
            Else
                Dim Row As DataRow = Me.Session.Company.GetCountryChoiceRow(Value)
                If Row IsNot Nothing Then
                    Return Row.Value(Of String)("CountryISO2")
                Else
                    State.Log.LogNote("Could not convert country '" & Value & "' to a two-character country code" & If(OrderNumber <> "", " for Acctivate order " & OrderNumber, "") & ".", Log.EntryType.WarningNote, False, Nothing, False)
                    Return Value
                End If
            End If
        End Function

        ''' <summary>
        ''' Writes one order object. Its status is always "awaiting_shipment" and its dates are
        ''' converted to Pacific time. The orderKey is the GUID, plus "-N" when PackageCount is
        ''' above 0: a GUID with PackageCount 2 gives "GUID-2", and 0 gives the bare GUID.
        ''' UploadReadyToShipOrders rebuilds the key the same way to match errors.
        ''' </summary>
        Private Sub AppendOrder(ByVal Request As System.Text.StringBuilder, ByVal Orders As OrdersReadyToShip, ByVal Order As DataRow)
            Dim PackageCount As Integer = Common.CInt2(Order("PackageCount"))

            Dim orderNumber As String = Common.CStr2(Order("OrderNumber"))
            Dim orderKey As String = Common.CStr2(Order("GUIDOrder")) & If(PackageCount > 0, "-" & Common.CStr2(PackageCount), "")
            Request.Append("{ ")
            Request.Append("""orderNumber"": " & JsonParser.ToJson(orderNumber))
            Request.Append(", ""orderKey"": " & JsonParser.ToJson(orderKey))
            Request.Append(", ""orderDate"": " & JsonParser.ToJson(LocalToPSTPDT(Common.ToNullableDate(Order("OrderDate")))))
            Request.Append(", ""shipByDate"": " & JsonParser.ToJson(LocalToPSTPDT(Common.ToNullableDate(Order("ShipmentPromisedDate")))))
            Request.Append(", ""orderStatus"": " & JsonParser.ToJson("awaiting_shipment"))
            Request.Append(", ""customerEmail"": " & JsonParser.ToJson(Common.CStr2(Order("ContactEMailAddress"))))
            Request.Append(", ""billTo"": ")
            ' Bill-to comes from the SoldTo fields but shares CompanyName with ship-to.
            Dim BillToName As String = Common.CStr2(Order("SoldToName")),
                BillToCompany As String = Common.CStr2(Order("CompanyName")),
                BillToAddress1 As String = Common.CStr2(Order("SoldToAddress1")),
                BillToAddress2 As String = Common.CStr2(Order("SoldToAddress2")),
                BillToAddress3 As String = Common.CStr2(Order("SoldToAddress3"))
            ' Reshapes name, company and street lines before they are written; see
            ' AddressToShipStation.
            AddressToShipStation(BillToName, BillToCompany, BillToAddress1, BillToAddress2, BillToAddress3)
            AppendAddress(Request, BillToName, BillToCompany, BillToAddress1, BillToAddress2, BillToAddress3, Common.CStr2(Order("SoldToCity")), Common.CStr2(Order("SoldToState")), Common.CStr2(Order("SoldToZip")), CountryToISO2(Common.CStr2(Order("SoldToCountry")), orderNumber), Common.CStr2(Order("ContactPhoneNumber")))
            Request.Append(", ""shipTo"": ")
            Dim ShipToName As String = Common.CStr2(Order("ShipToAttn")),
                ShipToCompany As String = Common.CStr2(Order("CompanyName")),
                ShipToAddress1 As String = Common.CStr2(Order("ShipToAddress1")),
                ShipToAddress2 As String = Common.CStr2(Order("ShipToAddress2")),
                ShipToAddress3 As String = Common.CStr2(Order("ShipToAddress3"))
            AddressToShipStation(ShipToName, ShipToCompany, ShipToAddress1, ShipToAddress2, ShipToAddress3)
            ' Both addresses use the contact phone number.
            AppendAddress(Request, ShipToName, ShipToCompany, ShipToAddress1, ShipToAddress2, ShipToAddress3, Common.CStr2(Order("ShipToCity")), Common.CStr2(Order("ShipToState")), Common.CStr2(Order("ShipToZip")), CountryToISO2(Common.CStr2(Order("ShipToCountry")), orderNumber), Common.CStr2(Order("ContactPhoneNumber")))
            Request.Append(", ""items"": ")
            Request.Append("[ ")
            AppendOrderItems(Request, Orders, Order)
            Request.Append(" ]")
            ' ZeroIfNull makes null totals go out as 0.
            Request.Append(", ""orderTotal"": " & JsonParser.ToJson(Common.ZeroIfNull(Order("TotalAmount"))))
            Request.Append(", ""amountPaid"": " & JsonParser.ToJson(Common.ZeroIfNull(Order("AmtPaid"))))
            Request.Append(", ""taxAmount"": " & JsonParser.ToJson(Common.ZeroIfNull(Order("SalesTax"))))
            Request.Append(", ""customerNotes"": " & JsonParser.ToJson(Common.CStr2(Order("ShippingInstructions"))))
            Request.Append(", ""internalNotes"": " & JsonParser.ToJson(Common.CStr2(Order("SpecialInstructions"))))
            ' The carrier is mapped with no base ID. The service below uses the carrier as its
            ' base ID, so a service ID can map differently per carrier.
            Request.Append(", ""carrierCode"": " & JsonParser.ToJson(ToOther("Carrier", Common.CStr2(Order("Carrier")), "")))
            Request.Append(", ""serviceCode"": " & JsonParser.ToJson(ToOther("CarrierService", Common.CStr2(Order("CarrierService")), Common.CStr2(Order("Carrier")))))
            Request.Append(" }")
        End Sub

        ''' <summary>
        ''' The first address line holds either the company name or a person's name. If it equals
        ''' the company, the name is blanked and the company kept; otherwise that line becomes the
        ''' name and the company is cleared. The other lines then shift up. For example, company
        ''' "Firm" with lines "Firm", "1 Main", "Suite 2" gives name "", company "Firm", street1 "1
        ''' Main", street2 "Suite 2", street3 "".
        ''' </summary>
        Private Sub AddressToShipStation(ByRef Name As String, ByRef CompanyName As String, ByRef Address1 As String, ByRef Address2 As String, ByRef Address3 As String)
            If Address1 = CompanyName Then
                Name = ""
            Else
                Name = Address1
                CompanyName = ""
            End If
            Address1 = Address2
            Address2 = Address3
            Address3 = ""
        End Sub

        ''' <summary>
        ''' Emits one item per detail row that Orders.GetDetails returns for this order's GUID, with
        ''' commas only between items.
        ''' </summary>
        Private Sub AppendOrderItems(ByVal Request As System.Text.StringBuilder, ByVal Orders As OrdersReadyToShip, ByVal Order As DataRow)
            Dim First As Boolean = True
            For Each DetailRow As DataRow In Orders.GetDetails(CType(Order("GUIDOrder"), Guid))
                If Not First Then
                    Request.Append(", ")
                End If
                First = False
                ' The arguments are positional. LineNumber becomes lineItemKey, and ProductID is
                ' sent as both sku and fulfillmentSku. ProductId, Adjustment and Weight get
                ' Nothing, so AppendOrderItem leaves those keys out, while imageUrl and
                ' shippingAmount are always written.
                AppendOrderItem(Request, Common.CStr2(DetailRow("LineNumber")), Common.CStr2(DetailRow("ProductID")), Common.CStr2(DetailRow("Description")), Nothing, Nothing, Nothing, Common.CStr2(DetailRow("DisplayQtyScheduled")), Common.FromAdo(DetailRow("DisplayPrice")), Common.FromAdo(DetailRow("LineTaxAmount")), Nothing, Common.CStr2(DetailRow("Location")), Nothing, Nothing, Common.CStr2(DetailRow("ProductID")), Nothing, Common.CStr2(DetailRow("UPC")))
            Next
        End Sub

		''' <summary>
		''' Always writes all ten fields, empty strings included.
		''' </summary>
		Private Sub AppendAddress(ByVal Request As System.Text.StringBuilder, ByVal Name As String, ByVal Company As String, ByVal Street1 As String, ByVal Street2 As String, ByVal Street3 As String, ByVal City As String, ByVal State As String, ByVal PostalCode As String, ByVal Country As String, ByVal Phone As String)
			Request.Append("{ ")
			Request.Append("""name"": " & JsonParser.ToJson(Name))
			Request.Append(", ""company"": " & JsonParser.ToJson(Company))
			Request.Append(", ""street1"": " & JsonParser.ToJson(Street1))
			Request.Append(", ""street2"": " & JsonParser.ToJson(Street2))
			Request.Append(", ""street3"": " & JsonParser.ToJson(Street3))
			Request.Append(", ""city"": " & JsonParser.ToJson(City))
			Request.Append(", ""state"": " & JsonParser.ToJson(State))
			Request.Append(", ""postalCode"": " & JsonParser.ToJson(PostalCode))
			Request.Append(", ""country"": " & JsonParser.ToJson(Country))
			Request.Append(", ""phone"": " & JsonParser.ToJson(Phone))
			Request.Append(" }")
		End Sub 'AppendAddress

		''' <summary>
		''' Writes a weight object with value and units.
		''' </summary>
		Private Sub AppendWeight(ByVal Request As System.Text.StringBuilder, ByVal Value As Object, ByVal Units As String)
			Request.Append("{ ")
			Request.Append("""value"": " & JsonParser.ToJson(Value))
			Request.Append(", ""units"": " & JsonParser.ToJson(Units))
			Request.Append(" }")
		End Sub 'AppendWeight

		''' <summary>
		''' Writes a single name/value option object.
		''' </summary>
		Private Sub AppendItemOption(ByVal Request As System.Text.StringBuilder, ByVal Name As String, ByVal Value As String)
			Request.Append("{ ")
			Request.Append("""name"": " & JsonParser.ToJson(Name))
			Request.Append(", ""value"": " & JsonParser.ToJson(Value))
			Request.Append(" }")
		End Sub 'AppendItemOption

		''' <summary>
		''' Fixed fields are always written. productId, fulfillmentSku, adjustment and upc are added
		''' only when non-empty, and weight only when Weight is not empty.
		''' </summary>
		Private Sub AppendOrderItem(ByVal Request As System.Text.StringBuilder, ByVal LineItemKey As String, ByVal SKU As String, ByVal Name As String, ByVal ImageURL As String, ByVal Weight As Object, ByVal WeightUnits As String, ByVal Quantity As Object, ByVal UnitPrice As Object, ByVal TaxAmount As Object, ByVal ShippingAmount As Object, ByVal WarehouseLocation As String, ByVal Options As String, ByVal ProductId As String, ByVal FulfillmentSku As String, ByVal Adjustment As String, ByVal UPC As String)
			Request.Append("{ ")
			Request.Append("""lineItemKey"": " & JsonParser.ToJson(LineItemKey))
			Request.Append(", ""sku"": " & JsonParser.ToJson(SKU))
			Request.Append(", ""name"": " & JsonParser.ToJson(Name))
			Request.Append(", ""imageUrl"": " & JsonParser.ToJson(ImageURL))
			If Weight <> "" Then
				Request.Append(", ""weight"": ")
				AppendWeight(Request, Weight, WeightUnits)
			End If
			Request.Append(", ""quantity"": " & JsonParser.ToJson(Quantity))
			Request.Append(", ""unitPrice"": " & JsonParser.ToJson(UnitPrice))
			Request.Append(", ""taxAmount"": " & JsonParser.ToJson(TaxAmount))
			Request.Append(", ""shippingAmount"": " & JsonParser.ToJson(ShippingAmount))
			Request.Append(", ""warehouseLocation"": " & JsonParser.ToJson(WarehouseLocation))
			If ProductId <> "" Then
				Request.Append(", ""productId"": " & JsonParser.ToJson(ProductId))
			End If
			If FulfillmentSku <> "" Then
				Request.Append(", ""fulfillmentSku"": " & JsonParser.ToJson(FulfillmentSku))
			End If
			If Adjustment <> "" Then
				Request.Append(", ""adjustment"": " & JsonParser.ToJson(Adjustment))
			End If
			If UPC <> "" Then
				Request.Append(", ""upc"": " & JsonParser.ToJson(UPC))
			End If
			Request.Append(" }")
		End Sub 'AppendOrderItem

		''' <summary>
		''' Looks up the ShipStation code for an Acctivate ID under this template. Code names the
		''' kind, such as "Carrier", and AcctivateBaseID narrows the lookup by parent, here the
		''' carrier for a service.
		''' </summary>
		Protected Function ToOther(ByVal Code As String, ByVal AcctivateID As String, ByVal AcctivateBaseID As String) As String
			Return m_Codes.ToOther(State.Template.TemplateID, Code, AcctivateID, AcctivateBaseID)
		End Function

		''' <summary>
		''' Reads /carriers, saves the response, and adds one Carrier code with an empty parent per
		''' item. A 404 is fatal here because Ignore404 is False.
		''' </summary>
		Protected Sub GetCarriers(ByVal Codes As List(Of Code))
            Dim Parser As JsonParser = PerformRequest(Url("/carriers"), "import_carrier_list", False)
            If Parser IsNot Nothing Then
                m_State.WriteFile("import_carrier_list.xml", Parser.PrettyPrint)
            End If
            Dim carriers = Parser.Select("/root/item")
            While carriers.MoveNext()
                Dim value = Parser.GetXPathValue(carriers.Current, "code")
                Dim name = Parser.GetXPathValue(carriers.Current, "name")
                Codes.Add(New Code("Carrier", "", value, name))
            End While
		End Sub

		''' <summary>
		''' Makes one request per carrier code. page only numbers the saved files, and each service
		''' code records its carrier as parent.
		''' </summary>
		Protected Sub GetCarrierServices(ByVal Codes As List(Of Code), CarrierCodes As List(Of Code))
			Dim page As Integer = 1
			For Each Code As Code In CarrierCodes
				Dim carrierCode As String = Code.ID
                Dim Parser As JsonParser = PerformRequest(Url("/carriers/listservices?carrierCode=" & Common.EscapeURL(carrierCode)), "import_carrier_service_list_" & page, False)
                If Parser IsNot Nothing Then
                    m_State.WriteFile("import_carrier_service_list_" & page & ".xml", Parser.PrettyPrint)
                End If
                Dim services = Parser.Select("/root/item")
                While services.MoveNext()
                    Dim value = Parser.GetXPathValue(services.Current, "code")
                    Dim name = Parser.GetXPathValue(services.Current, "name")
                    Codes.Add(New Code("CarrierService", carrierCode, value, name))
                End While
				page += 1
			Next Code
		End Sub

		''' <summary>
		''' Carriers are fetched first and copied into the result, then their services are appended.
		''' The result lists every carrier before any service, and the carrier list drives the
		''' service requests.
		''' </summary>
		Public Function DownloadCodes() As System.Collections.Generic.List(Of Code) Implements IDownloadCodes.DownloadCodes
			Dim Codes As List(Of Code) = New List(Of Code)
			Dim CarrierCodes As List(Of Code) = New List(Of Code)
			GetCarriers(CarrierCodes)
			For Each Code As Code In CarrierCodes
				Codes.Add(Code)
			Next Code
			GetCarrierServices(Codes, CarrierCodes)

			Return Codes
		End Function

	End Class 'ShipStationConnector

End Namespace 'ACCTivateApp.ACCTivate.DataExchange
