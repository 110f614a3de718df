' Connects the order-download, inventory-upload and shipment-upload interfaces to Amazon
' Marketplace Web Service. Order downloads run in stages that pass data only through XML files in
' TempDirectory named from OutBasename: header pages (_headers_N), per-order item pages
' (_details_O_P), and a merged OutBasename.xml that MergeOrders builds from those files. Each
' order-download call is retried without limit on a RequestThrottled error. The retry waits on
' MonitorObject, so Cancel can pulse the wait; the shared m_Cancel flag then ends the download
' with ACCTivateCancelException. Inventory and shipment uploads each write an XML feed to a file,
' submit that file, and save the reply next to it. The shared URL helpers build and sign query
' strings by hand, apart from the client libraries.
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Globalization
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateAppInterfaces
Imports amz = MarketplaceWebServiceOrders
Imports mws = MarketplaceWebService
Imports System.Web

Namespace ACCTivateApp.ACCTivate.DataExchange
    ''' <summary>
    ''' Seller, merchant and marketplace settings come from the template's Source options. In the
    ''' client-library requests, SellerID overrides MerchantID when both are set, because it is
    ''' assigned second.
    ''' </summary>
    Public Class AmazonConnector
        Inherits ShoppingCartConnector
        Implements IDownloadOrdersByDateRange, IDownloadOrder, IDownloadOrders, IUploadInventory, IUploadShipments

#Region "Shared Utility Members and Classes"

        ''' <summary>
        ''' Signs Parameters in place and returns Url followed by the signed query. Timestamp,
        ''' SignatureMethod, SignatureVersion and Version are set, replacing any earlier values,
        ''' before sorting, so they are part of what is signed. Signature is added only after the
        ''' string to sign is built, so it never signs itself, and it is appended after the sort, so
        ''' it comes last in the returned query. The caller's Parameters list is changed by this
        ''' call.
        ''' </summary>
        Public Shared Function GenerateAmazonURL(ByVal SecretKey As String, ByVal Method As String, _
        ByVal Url As String, ByVal Parameters As Parameters) As String
            Dim builder As New StringBuilder()
            Dim StringToSign As New StringBuilder()
            ' Parsed only to pull out the host, the path and any existing query for the string to
            ' sign.
            Dim uri As New Uri(Url)

            ' The universal sortable pattern puts a space between date and time; replacing it with
            ' T gives the yyyy-MM-ddTHH:mm:ssZ form. Invariant culture keeps the digits and
            ' separators fixed whatever the user's locale.
            Parameters.SetValue("Timestamp", Replace(Common.FormatDate(Date.UtcNow, "u", CultureInfo.InvariantCulture), " ", "T"))
            Parameters.SetValue("SignatureMethod", "HmacSHA256")
            Parameters.SetValue("SignatureVersion", "2")
            Parameters.SetValue("Version", "2011-01-01")

            ' The ordinal sort by name fixes one order for both the string to sign and the
            ' returned query, so the two match. For example "AWSAccessKeyId" sorts before
            ' "Action", because uppercase 'W' has a lower code than 'c'.
            Parameters.Sort(New Parameter.Comparer)
            ' The string to sign has four newline-separated parts: the upper-cased method, the
            ' host, the absolute path, and then the query text.
            StringToSign.Append(UCase(Method))
            StringToSign.Append(vbLf)
            StringToSign.Append(uri.Host)
            StringToSign.Append(vbLf)
            StringToSign.Append(uri.AbsolutePath)
            StringToSign.Append(vbLf)
            ' Mid from position 2 drops the leading "?" of any query already on Url. With no
            ' query, Uri.Query is empty, this adds nothing, and only the encoded parameters
            ' follow.
            StringToSign.Append(Mid(uri.Query, 2))
            StringToSign.Append(Parameters.ToString)

            ' Signature is stored as an ordinary parameter so ToString percent-encodes it; Base64
            ' characters such as "+", "/" and "=" become %2B, %2F and %3D.
            Parameters.SetValue("Signature", GenerateSignature(SecretKey, StringToSign.ToString))
            Return (Url & "?" & Parameters.ToString)
        End Function

        ''' <summary>
        ''' Adds the account parameters from the template, then delegates to the shared overload
        ''' with Template.Password as the signing key. MerchantID and SellerID map to two separate
        ''' parameters, Merchant and SellerId, and each is added only when non-empty.
        ''' </summary>
        Public Function GenerateAmazonURL(ByVal Method As String, ByVal Url As String, ByVal Parameters As Parameters) As String
            Parameters.SetValue("AWSAccessKeyId", Me.Template.Username)
            Dim OptionValue As String = Template.GetOption("Source", "MerchantID")
            If OptionValue <> "" Then Parameters.SetValue("Merchant", OptionValue)
            OptionValue = Template.GetOption("Source", "SellerID")
            If OptionValue <> "" Then Parameters.SetValue("SellerId", OptionValue)

            OptionValue = Template.GetOption("Source", "MarketplaceIDs")
            If OptionValue <> "" Then
                ' A comma-separated MarketplaceIDs option becomes numbered parameters starting at
                ' 1, with spaces trimmed: "A1, B2" gives MarketplaceId.Id.1=A1 and
                ' MarketplaceId.Id.2=B2.
                Dim Pieces() As String = Split(OptionValue, ",")
                For X As Integer = 0 To UBound(Pieces)
                    Parameters.SetValue("MarketplaceId.Id." & (X + 1), Trim(Pieces(X)))
                Next
            End If
            Return GenerateAmazonURL(Me.Template.Password, Method, Url, Parameters)
        End Function

        ''' <summary>
        ''' The HMAC-SHA256 digest is 32 bytes, so the Base64 result is always 44 characters long
        ''' and ends in one "=".
        ''' </summary>
        Private Shared Function GenerateSignature(ByVal Key As String, ByVal StringToSign As String) As String
            ' The secret key is used as its UTF-8 bytes. ASCII encoding of the string to sign
            ' relies on the parameter values already being percent-encoded at this point.
            Return Convert.ToBase64String(HmacSHA256(System.Text.Encoding.UTF8.GetBytes(Key), System.Text.Encoding.ASCII.GetBytes(StringToSign)))
        End Function

        ''' <summary>
        ''' A new HMACSHA256 instance per call means no hashing state is carried from one signature
        ''' to the next.
        ''' </summary>
        Private Shared Function HmacSHA256(ByVal Key() As Byte, ByVal Message() As Byte) As Byte()
            Dim provider As New HMACSHA256(Key)
            Return provider.ComputeHash(Message)
        End Function

        ''' <summary>
        ''' A single name/value pair. When a Parameters list is rendered, Name is written unencoded
        ''' and Value is percent-encoded by URLEncode.
        ''' </summary>
        Public Class Parameter
            Public Name As String
            Public Value As String

            Public Sub New(ByVal Name As String, ByVal Value As String)
                Me.Name = Name
                Me.Value = Value
            End Sub

            ''' <summary>
            ''' Orders parameters by name with an ordinal comparison, so the result does not depend
            ''' on the current culture.
            ''' </summary>
            Public Class Comparer
                Implements IComparer(Of AmazonConnector.Parameter)

                Function Compare(ByVal x As Parameter, ByVal y As Parameter) As Integer Implements IComparer(Of Parameter).Compare
                    Return String.Compare(x.Name, y.Name, StringComparison.Ordinal)
                End Function
            End Class

            ''' <summary>
            ''' Works on UTF-8 bytes rather than characters, so every output character is ASCII. The
            ''' final ASCII decode loses nothing, because only ASCII bytes are ever added to the
            ''' list.
            ''' </summary>
            Public Shared Function URLEncode(ByVal Value As String) As String
                Dim changeArray As Byte()
                Dim encoded As New List(Of Byte)
                changeArray = Encoding.UTF8.GetBytes(Value)
                For Each b As Byte In changeArray
                    ' Only ASCII letters, digits, "-", "_", "." and "~" pass through unchanged;
                    ' every other byte is written as %XX. Multi-byte UTF-8 characters
                    ' are encoded byte by byte, so "é" becomes "%C3%A9".
                    If ((b >= 97) AndAlso (b <= 122)) OrElse ((b >= 65) AndAlso (b <= 90)) OrElse _
                                ((b >= 48) AndAlso (b <= &H39)) OrElse (((b = 45) OrElse (b = 46) OrElse (b = 95)) OrElse (b = &H7E)) Then
                        encoded.Add(b)
                    Else
                        ' Hex gives uppercase digits with no padding, so bytes below 16 need a
                        ' leading zero. A line feed (10) gives "A", padded to "0A" and written as
                        ' "%0A"; a space (32) becomes "%20".
                        Dim hexText As String = Hex(b)
                        If hexText.Length = 1 Then
                            hexText = "0" & hexText
                        End If
                        ' &H25 is the "%" character; the two hex digit characters follow it.
                        encoded.Add(&H25)
                        encoded.Add(Asc(Mid(hexText, 1, 1)))
                        encoded.Add(Asc(Mid(hexText, 2, 1)))
                    End If
                Next
                Return Encoding.ASCII.GetString(encoded.ToArray)
            End Function
        End Class

        ''' <summary>
        ''' An ordered list of parameters that renders itself as a query string. Order matters,
        ''' because GenerateAmazonURL signs exactly this rendered text.
        ''' </summary>
        Public Class Parameters
            Inherits List(Of Parameter)

            ''' <summary>
            ''' Joins Name=EncodedValue pairs with "&amp;" in list order, with no leading separator;
            ''' an empty list renders as an empty string. Name "A" with value "x y" followed by name
            ''' "B" with value "z" gives "A=x%20y&amp;B=z".
            ''' </summary>
            Public Overrides Function ToString() As String
                Dim builder As New StringBuilder()
                For Each param As Parameter In Me
                    If builder.Length <> 0 Then
                        builder.Append("&")
                    End If
                    builder.Append(param.Name)
                    builder.Append("=")
                    builder.Append(Parameter.URLEncode(param.Value))
                Next param
                Return builder.ToString()
            End Function

            ''' <summary>
            ''' Replaces the value of the first parameter with a matching name and keeps its
            ''' position; otherwise it appends a new parameter. Repeated calls therefore never
            ''' create duplicate names.
            ''' </summary>
            Public Sub SetValue(ByVal Name As String, ByVal Value As String)
                For Each p As Parameter In Me
                    If p.Name = Name Then
                        p.Value = Value
                        Exit Sub
                    End If
                Next
                Me.Add(New Parameter(Name, Value))
            End Sub
        End Class

#End Region

#Region " IDownloadOrders Members "

        ''' <summary>
        ''' Read from the template's Order options on every access, so a change to the option
        ''' applies to the next XPath built from PendingFilter.
        ''' </summary>
        Private ReadOnly Property DownloadItemsForPendingOrders() As Boolean
            Get
                Return CBoolean(Template.GetOption("Order", "DownloadItemsForPendingOrders"), False, False)
            End Get
        End Property

        ''' <summary>
        ''' XPath predicate appended to the AmazonOrderId paths. ".." steps up to the enclosing
        ''' Order, so an order whose OrderStatus is Pending is left out of the item download. When
        ''' pending items are wanted, the predicate is empty and every ID is selected. Pending
        ''' orders still appear in the header files and the merged output, only without an
        ''' OrderItems element.
        ''' </summary>
        Private ReadOnly Property PendingFilter() As String
            Get
                If DownloadItemsForPendingOrders Then Return "" Else Return "[not(../amazon:OrderStatus = 'Pending')]"
            End Get
        End Property

        ''' <summary>
        ''' Fetches order headers for the given IDs in batches of up to 50 and writes each response
        ''' to OutBasename_headers_N.xml, starting at N=1. It returns the IDs in those responses
        ''' that pass PendingFilter. For 120 IDs, requests go out after indices 49, 99 and 119,
        ''' giving header files of 50, 50 and 20 orders. An empty list makes no request, writes no
        ''' file and returns an empty list.
        ''' </summary>
        Private Function DownloadOrderHeaders(ByVal OrderNumbers As List(Of String), ByVal OutBasename As String) As List(Of String)
            Dim ReturnList As New List(Of String)
            ' The lock on MonitorObject is held for the whole download because Monitor.Wait below
            ' requires it. Wait releases the lock while sleeping, which lets Cancel enter it and
            ' pulse.
            SyncLock MonitorObject
                'Set up Amazon Web-client
                Dim amzConfig As New amz.MarketplaceWebServiceOrdersConfig
                amzConfig.ServiceURL = Template.Url
                ' A new client for each call, built from the template's URL, username and
                ' password.
                Dim amzClient As New amz.MarketplaceWebServiceOrdersClient( _
                    Template.Username, _
                    Template.Password, _
                    "JaltaLor!", _
                    GetACCTivateVersion.ToString, _
                    amzConfig)

                Dim request As New amz.Model.GetOrderRequest
                Dim orderResponse As amz.Model.GetOrderResponse = Nothing

                'Set up the request parameters
                Dim TempString As String = Template.GetOption("Source", "MerchantID")
                ' SellerID is applied after MerchantID, so it wins when both options are set.
                If TempString <> "" Then request.SellerId = TempString
                TempString = Template.GetOption("Source", "SellerID")
                If TempString <> "" Then request.SellerId = TempString

                'Query the orders, 50 at a time
                Dim startIndex As Integer = 0
                Dim pageIndex As Integer = 1
                Dim ResponseText As String
                Dim Answer As Boolean
                ' IDs build up on one request object. The batch is sent when it reaches 50 IDs or
                ' when the last ID has been added, and is then cleared for the next batch.
                While startIndex < OrderNumbers.Count
                    'Add items for this query page
                    request.AmazonOrderId.Add(OrderNumbers(startIndex))
                    'If we have reached our page size or the end of all available orders, do the query
                    If (request.AmazonOrderId.Count = 50) OrElse _
                        (startIndex = OrderNumbers.Count - 1) Then
                        'Do the query, retrying at a longer interval (1 minute) indefinitely if Amazon's traffic-limiting kicks in
                        Do
                            ' Answer is the retry flag. It is set only on a throttling error, so a
                            ' success ends the loop and any other error leaves it by being
                            ' rethrown.
                            Answer = False
                            Try
                                orderResponse = amzClient.GetOrder(request)
                            Catch ex As amz.MarketplaceWebServiceOrdersException
                                If ex.ErrorCode = "RequestThrottled" Then
                                    ' Sleeps up to 60 seconds on the monitor. A Pulse from Cancel
                                    ' ends the wait early, and the m_Cancel check below then
                                    ' throws.
                                    Monitor.Wait(MonitorObject, 60000)
                                    Answer = True
                                Else
                                    Throw
                                End If
                            End Try
                            ' Checked after every attempt, whether it succeeded or was throttled,
                            ' so a cancel requested during a web call takes effect as soon as that
                            ' call returns.
                            If m_Cancel Then Throw New ACCTivateCancelException("Canceled.")
                        Loop While Answer

                        'Save the entire output for this page into a file
                        ResponseText = orderResponse.ToXML
                        ' Pages go to disk because MergeOrders reads the header files back by
                        ' name. Numbering starts at 1 and has no gaps, since readers stop at the
                        ' first missing number.
                        Using s As New StreamWriter(TempDirectory & "\" & OutBasename & "_headers_" & pageIndex & ".xml")
                            s.Write(ResponseText)
                        End Using

                        'Retrieve a list of orders with details to be downloaded
                        Dim responseDocument As New XPathDocument(New StringReader(ResponseText))
                        Dim responseNavigator As XPathNavigator = responseDocument.CreateNavigator
                        Dim nsMgr As New XmlNamespaceManager(responseNavigator.NameTable)
                        nsMgr.AddNamespace("amazon", "https://mws.amazonservices.com/Orders/2013-09-01")
                        ' Collects the order IDs for the item download from this page only, after
                        ' PendingFilter is applied.
                        For Each Navigator As XPathNavigator In responseNavigator.Select("/amazon:GetOrderResponse/amazon:GetOrderResult/amazon:Orders/amazon:Order/amazon:AmazonOrderId" & _
                            PendingFilter, nsMgr)
                            ReturnList.Add(Navigator.Value)
                        Next
                        'Reset for the next page 
                        request.AmazonOrderId.Clear()
                        ' pageIndex advances only after a page has been written, which keeps the
                        ' file numbers contiguous.
                        pageIndex += 1
                    End If
                    startIndex += 1
                End While
            End SyncLock
            Return ReturnList
        End Function

        ''' <summary>
        ''' Runs the stages in order: headers for the requested IDs, items for the IDs that pass
        ''' PendingFilter, then the merge. MergeOrders depends on the files the first two stages
        ''' wrote.
        ''' </summary>
        Private Sub DownloadOrders(ByVal OrderNumbers As System.Collections.Generic.List(Of String), ByVal OutBasename As String) Implements IDownloadOrders.DownloadOrders
            Dim NewOrderNumbers As List(Of String) = DownloadOrderHeaders(OrderNumbers, OutBasename)
            DownloadOrderItems(NewOrderNumbers, OutBasename)
            MergeOrders(OutBasename)
        End Sub

        ''' <summary>
        ''' Downloads the items of each order in OrderNumbers, one order at a time, following
        ''' NextToken paging. Each page is saved as OutBasename_details_O_P.xml, where O is the
        ''' 1-based position in OrderNumbers and P is the page number; the second page of the third
        ''' order is _details_3_2.xml. Throttled calls wait 7 seconds and retry without limit.
        ''' </summary>
        Private Sub DownloadOrderItems(ByVal OrderNumbers As List(Of String), ByVal OutBasename As String)
            ' When the date-range DownloadOrders already holds this lock, entering it again on the
            ' same thread is allowed, because Monitor locks are re-entrant for their owner.
            SyncLock MonitorObject
                'Set up Amazon Web-client
                Dim amzConfig As New amz.MarketplaceWebServiceOrdersConfig
                amzConfig.ServiceURL = Template.Url
                Dim amzClient As New amz.MarketplaceWebServiceOrdersClient( _
                    Template.Username, _
                    Template.Password, _
                    "JaltaLor!", _
                    GetACCTivateVersion.ToString, _
                    amzConfig)

                Dim request As New amz.Model.ListOrderItemsRequest
                Dim itemsResponse As amz.Model.ListOrderItemsResponse = Nothing

                'Set up the request parameters
                Dim TempString As String = Template.GetOption("Source", "MerchantID")
                If TempString <> "" Then request.SellerId = TempString
                TempString = Template.GetOption("Source", "SellerID")
                If TempString <> "" Then request.SellerId = TempString

                'Prepare followup requests
                Dim itemsNextTokenRequest As New amz.Model.ListOrderItemsByNextTokenRequest
                Dim itemsNextTokenResponse As amz.Model.ListOrderItemsByNextTokenResponse = Nothing
                ' The follow-up request reuses the SellerId chosen for the first request.
                itemsNextTokenRequest.SellerId = request.SellerId

                'Query the orders one at a time
                Dim ResponseText As String
                Dim NextToken As String
                Dim Answer As Boolean
                Dim namespaceManager As XmlNamespaceManager
                Dim responseReader As XPathDocument
                Dim responseNavigator As XPathNavigator
                For OrderIndex As Integer = 0 To OrderNumbers.Count - 1
                    'Do the query, retrying at a longer interval (7 seconds) indefinitely if Amazon's traffic-limiting kicks in
                    'Set the order-number on the request
                    request.AmazonOrderId = OrderNumbers(OrderIndex)
                    Do
                        Answer = False
                        Try
                            itemsResponse = amzClient.ListOrderItems(request)
                        Catch ex As amz.MarketplaceWebServiceOrdersException
                            If ex.ErrorCode = "RequestThrottled" Then
                                ' Item calls wait 7 seconds between throttled attempts, instead of
                                ' the 60 seconds used for order lists.
                                Monitor.Wait(MonitorObject, 7000)
                                Answer = True
                            Else
                                Throw
                            End If
                        End Try
                        If m_Cancel Then Throw New ACCTivateCancelException("Canceled.")
                    Loop While Answer

                    'Save the output for this XML tree into a string
                    ResponseText = itemsResponse.ToXML

                    ' Page numbering restarts at 1 for each order.
                    Dim listPageIndex As Integer = 1
                    ' Each pass writes the page held in ResponseText. If that page has a
                    ' NextToken, the pass fetches the next page into ResponseText for the
                    ' following pass. The loop ends after writing a page without a token.
                    Do
                        'Save the output from Amazon into a file
                        Using s As New StreamWriter(TempDirectory & "\" & OutBasename & "_details_" & OrderIndex + 1 & "_" & listPageIndex & ".xml")
                            s.Write(ResponseText)
                        End Using

                        'Parse the order details
                        responseReader = New XPathDocument(New StringReader(ResponseText))
                        responseNavigator = responseReader.CreateNavigator
                        namespaceManager = New XmlNamespaceManager(responseNavigator.NameTable)
                        namespaceManager.AddNamespace("amazon", "https://mws.amazonservices.com/Orders/2013-09-01")
                        'Check for paged results
                        NextToken = GetXPathValue(responseNavigator, "//amazon:NextToken", namespaceManager)
                        If NextToken <> "" Then
                            'Need to get next page of results
                            itemsNextTokenRequest.NextToken = NextToken
                            Do
                                Answer = False
                                Try
                                    itemsNextTokenResponse = amzClient.ListOrderItemsByNextToken(itemsNextTokenRequest)
                                Catch ex As amz.MarketplaceWebServiceOrdersException
                                    If ex.ErrorCode = "RequestThrottled" Then
                                        Monitor.Wait(MonitorObject, 7000)
                                        Answer = True
                                    Else
                                        Throw
                                    End If
                                End Try
                                If m_Cancel Then Throw New ACCTivateCancelException("Canceled.")
                            Loop While Answer
                            'Save the output for this XML tree into a string
                            ResponseText = itemsNextTokenResponse.ToXML
                        End If
                        listPageIndex += 1
                    Loop While NextToken <> ""
                Next
            End SyncLock
        End Sub

        ''' <summary>
        ''' Downloads a single order by wrapping its ID in a one-element list. The file layout is
        ''' the same as for a batch: the header goes to _headers_1.xml and its items, if fetched, to
        ''' _details_1_P.xml.
        ''' </summary>
        Public Sub DownloadOrder(ByVal OrderNumber As String, ByVal OutBasename As String) Implements IDownloadOrder.DownloadOrder
            Dim OrderNumbers As New List(Of String)
            OrderNumbers.Add(OrderNumber)
            Me.DownloadOrders(OrderNumbers, OutBasename)
        End Sub

        ''' <summary>
        ''' Lists orders created between the optional dates, saves each result page, reads the order
        ''' IDs back from those files, then downloads the items and merges. A missing start or end
        ''' date leaves that bound off the request. The headers come from ListOrders itself, so
        ''' GetOrder is not called on this path.
        ''' </summary>
        Public Sub DownloadOrders(ByVal StartOrderDate As System.Nullable(Of Date), ByVal EndOrderDate As System.Nullable(Of Date), ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
            Dim OrderNumbers As New List(Of String)
            ' The whole sequence, including DownloadOrderItems and MergeOrders, runs under one
            ' lock on MonitorObject; the SyncLock inside DownloadOrderItems re-enters it on the
            ' same thread.
            SyncLock MonitorObject
                'Set up Amazon Web-client
                Dim amzConfig As New amz.MarketplaceWebServiceOrdersConfig
                amzConfig.ServiceURL = Template.Url
                Dim amzClient As New amz.MarketplaceWebServiceOrdersClient( _
                    Template.Username, _
                    Template.Password, _
                    "JaltaLor!", _
                    GetACCTivateVersion.ToString, _
                    amzConfig)

                Dim request As New amz.Model.ListOrdersRequest
                Dim ordersResponse As amz.Model.ListOrdersResponse = Nothing

                'Set up the request parameters
                Dim TempString As String = Template.GetOption("Source", "MerchantID")
                If TempString <> "" Then request.SellerId = TempString
                TempString = Template.GetOption("Source", "SellerID")
                If TempString <> "" Then request.SellerId = TempString

                ' Each trimmed entry of the comma-separated MarketplaceIDs option is added to the
                ' request's marketplace list.
                TempString = Template.GetOption("Source", "MarketplaceIDs")
                If TempString <> "" Then
                    Dim Pieces() As String = Split(TempString, ",")
                    For X As Integer = 0 To UBound(Pieces)
                        request.MarketplaceId.Add(Trim(Pieces(X)))
                    Next
                End If
                ' The dates are passed as given; no conversion to UTC happens here.
                If StartOrderDate.HasValue Then request.CreatedAfter = StartOrderDate.Value
                If EndOrderDate.HasValue Then request.CreatedBefore = EndOrderDate.Value

                'Prepare followup requests
                Dim ordersNextTokenRequest As New amz.Model.ListOrdersByNextTokenRequest
                Dim ordersNextTokenResponse As amz.Model.ListOrdersByNextTokenResponse = Nothing
                ordersNextTokenRequest.SellerId = request.SellerId

                'Do the query, retrying at a longer interval (1 minute) indefinitely if Amazon's traffic-limiting kicks in
                Dim Answer As Boolean
                Do
                    Answer = False
                    Try
                        ordersResponse = amzClient.ListOrders(request)
                    Catch ex As amz.MarketplaceWebServiceOrdersException
                        If ex.ErrorCode = "RequestThrottled" Then
                            Monitor.Wait(MonitorObject, 60000)
                            Answer = True
                        Else
                            Throw
                        End If
                    End Try
                    If m_Cancel Then Throw New ACCTivateCancelException("Canceled.")
                Loop While Answer

                'Save the entire output into a string
                Dim ResponseText As String = ordersResponse.ToXML

                'Check for paged results
                Dim NextToken As String
                Dim I As Integer = 1
                ' Writes the current page, reads its NextToken, and fetches the next page when a
                ' token is present. The loop ends after writing the page that has no token.
                Do
                    'Save the output from Amazon into a file
                    Using s As New StreamWriter(TempDirectory & "\" & OutBasename & "_headers_" & I & ".xml")
                        s.Write(ResponseText)
                    End Using
                    ' NextToken is read from the same text that was just saved, so the file and
                    ' the paging decision always agree.
                    Dim responseDocument As New XPathDocument(New StringReader(ResponseText))
                    Dim responseNavigator As XPathNavigator = responseDocument.CreateNavigator
                    Dim nsMgr As New XmlNamespaceManager(responseNavigator.NameTable)
                    nsMgr.AddNamespace("amazon", "https://mws.amazonservices.com/Orders/2013-09-01")
                    ' The NextToken path is anchored at the root, so it must name the response
                    ' type that produced this page.
                    If I = 1 Then
                        NextToken = GetXPathValue(responseNavigator, "/amazon:ListOrdersResponse/amazon:ListOrdersResult/amazon:NextToken", nsMgr)
                    Else
                        NextToken = GetXPathValue(responseNavigator, "/amazon:ListOrdersByNextTokenResponse/amazon:ListOrdersByNextTokenResult/amazon:NextToken", nsMgr)
                    End If
                    If NextToken <> "" Then
                        'Need to get next page of results
                        ordersNextTokenRequest.NextToken = NextToken
                        'Do the query, retrying at a longer interval (1 minute) indefinitely if Amazon's traffic-limiting kicks in
                        Do
                            Answer = False
                            Try
                                ordersNextTokenResponse = amzClient.ListOrdersByNextToken(ordersNextTokenRequest)
                            Catch ex As amz.MarketplaceWebServiceOrdersException
                                If ex.ErrorCode = "RequestThrottled" Then
                                    Monitor.Wait(MonitorObject, 60000)
                                    Answer = True
                                Else
                                    Throw
                                End If
                            End Try
                            If m_Cancel Then Throw New ACCTivateCancelException("Canceled.")
                        Loop While Answer
                        'Save the entire output into a string
                        ResponseText = ordersNextTokenResponse.ToXML
                    End If
                    I += 1
                Loop While NextToken <> ""

                'Retrieve a list of orders with details to be downloaded
                I = 1
                Dim xReader As XmlReader
                Dim xPathDoc As XPathDocument
                Dim xNav As XPathNavigator
                Dim NS As XmlNamespaceManager
                Dim idNodes As XPathNodeIterator
                Do While True
                    Dim Path As String = TempDirectory & "\" & OutBasename & "_headers_" & I & ".xml"
                    If Not File.Exists(Path) Then Exit Do
                    xReader = XmlReader.Create(Path)
                    Try
                        xPathDoc = New XPathDocument(xReader)
                        xNav = xPathDoc.CreateNavigator
                        NS = New XmlNamespaceManager(xNav.NameTable)
                        NS.AddNamespace("amazon", "https://mws.amazonservices.com/Orders/2013-09-01")
                        ' The root element names differ by page for the same reason as in the
                        ' NextToken lookup above.
                        If I = 1 Then
                            idNodes = xNav.Select("/amazon:ListOrdersResponse/amazon:ListOrdersResult/amazon:Orders/amazon:Order/amazon:AmazonOrderId" & PendingFilter, NS)
                        Else
                            idNodes = xNav.Select("/amazon:ListOrdersByNextTokenResponse/amazon:ListOrdersByNextTokenResult/amazon:Orders/amazon:Order/amazon:AmazonOrderId" & PendingFilter, NS)
                        End If
                        Do While idNodes.MoveNext
                            OrderNumbers.Add(idNodes.Current.Value)
                        Loop
                    Finally
                        ' The reader is disposed in Finally, so the file is released even when
                        ' parsing or selection fails.
                        If Not (xReader Is Nothing) Then xReader.Dispose()
                    End Try
                    I += 1
                Loop
                ' Only the IDs that passed PendingFilter get item files; MergeOrders still writes
                ' every order found in the header files.
                DownloadOrderItems(OrderNumbers, OutBasename)
                MergeOrders(OutBasename)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Tries the current culture's general date format first, then a fixed month/day/year
        ''' 24-hour form, and treats both as UTC. With AssumeUniversal alone, .NET returns the value
        ''' converted to local time, which is why MergeOrders calls ToUniversalTime on the result.
        ''' Text in neither form raises an exception that quotes the value.
        ''' </summary>
        Private Function ParseDate(ByVal Value As String) As DateTime
            Dim D As DateTime
            If DateTime.TryParseExact(Value, "G", Nothing, DateTimeStyles.AssumeUniversal, D) Then
                Return D
            ElseIf DateTime.TryParseExact(Value, "MM/dd/yyyy HH:mm:ss", Nothing, DateTimeStyles.AssumeUniversal, D) Then
                Return D
            Else
                Throw New Exception("Unrecognized date returned by Amazon's web server: '" & Value & "'")
            End If
        End Function

        ''' <summary>
        ''' Builds OutBasename.xml as one Orders root holding every Order from the header files, in
        ''' file order. Each Order is followed by an OrderItems element gathered from that order's
        ''' detail files, when any exist. The first pass maps each AmazonOrderId to the O number of
        ''' its _details_O_1.xml file. The second pass streams the header orders and finds their
        ''' items through that map.
        ''' </summary>
        Private Sub MergeOrders(ByVal OutBasename As String)
            'Create the list of file numbers for orders
            Dim OrderFileNumbers As New Dictionary(Of String, Integer)
            Dim X As Integer = 1
            Dim Y As Integer = 1
            Dim Path As String
            Dim AmazonOrderID As String
            Dim document As XPathDocument
            Dim xmlNavigator As XPathNavigator
            Dim nsMgr As XmlNamespaceManager
            Dim order As XPathNodeIterator
            ' Only the first page of each order is read here (Y stays 1), because that page has
            ' the ListOrderItems root holding the AmazonOrderId. X advances until _details_X_1.xml
            ' is missing.
            Do
                Path = TempDirectory & "\" & OutBasename & "_details_" & X & "_" & Y & ".xml"
                If Not File.Exists(Path) Then Exit Do
                Using sr As TextReader = New StreamReader(Path, Encoding.UTF8)
                    document = New XPathDocument(sr)
                    xmlNavigator = document.CreateNavigator
                    nsMgr = New XmlNamespaceManager(xmlNavigator.NameTable)
                    nsMgr.AddNamespace("amazon", "https://mws.amazonservices.com/Orders/2013-09-01")
                    AmazonOrderID = GetXPathValue(xmlNavigator, "/amazon:ListOrderItemsResponse/amazon:ListOrderItemsResult/amazon:AmazonOrderId", nsMgr)
                    If AmazonOrderID <> "" Then
                        ' If the same order ID appears in two detail files, the first file number
                        ' is kept.
                        If Not OrderFileNumbers.ContainsKey(AmazonOrderID) Then
                            OrderFileNumbers.Add(AmazonOrderID, X)
                        End If
                    End If
                End Using
                X += 1
            Loop
            Dim orderNum As Integer
            ' The merged file is written as UTF-8 and closed in the Finally block, even if reading
            ' a page fails part way through.
            Dim Writer As XmlWriter = New XmlTextWriter(TempDirectory & "\" & OutBasename & ".xml", Encoding.UTF8)
            Try
                Writer.WriteStartElement("Orders", "https://mws.amazonservices.com/Orders/2013-09-01")
                Dim orderFileNumber As Integer
                orderNum = 1
                X = 1
                ' orderNum walks the header files from 1 until one is missing.
                Do While True
                    Path = TempDirectory & "\" & OutBasename & "_headers_" & orderNum & ".xml"
                    If Not File.Exists(Path) Then Exit Do
                    Using sr As TextReader = New StreamReader(Path, Encoding.UTF8)
                        document = New XPathDocument(sr)
                        xmlNavigator = document.CreateNavigator
                        nsMgr = New XmlNamespaceManager(xmlNavigator.NameTable)
                        nsMgr.AddNamespace("amazon", "https://mws.amazonservices.com/Orders/2013-09-01")
                        ' The descendant search matches Order elements whatever the root of the
                        ' header file, so GetOrder, ListOrders and ListOrdersByNextToken pages are
                        ' handled the same way.
                        order = xmlNavigator.Select("//amazon:Order", nsMgr)
                        While order.MoveNext

                            Dim settingsNodes As XPathNodeIterator
                            Dim orderid As String = GetXPathValue(order.Current, "amazon:AmazonOrderId", nsMgr)
                            Writer.WriteStartElement("Order")

                            ' Copies every child element and text node of the Order in document
                            ' order. The two date elements are rewritten; everything else passes
                            ' through unchanged with its content.
                            settingsNodes = order.Current.Select("*|text()", nsMgr)
                            While settingsNodes.MoveNext
                                If settingsNodes.Current.NodeType = XPathNodeType.Element AndAlso _
                                (settingsNodes.Current.Name = "PurchaseDate" OrElse _
                                settingsNodes.Current.Name = "LastUpdateDate") Then
                                    Writer.WriteStartElement(settingsNodes.Current.Name)
                                    ' An empty date element stays empty. Otherwise ParseDate's
                                    ' local-time result is turned back into UTC and written as
                                    ' yyyy-MM-ddTHH:mm:ssZ, so a 3:05:09 PM UTC time is written as
                                    ' 15:05:09 followed by Z.
                                    If settingsNodes.Current.Value <> "" Then _
                                    Writer.WriteValue(ParseDate(settingsNodes.Current.Value).ToUniversalTime.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'", Nothing))
                                    Writer.WriteEndElement()
                                Else
                                    Writer.WriteNode(settingsNodes.Current, True)
                                End If
                            End While

                            'Now let's grab the items, by looking for the appropriate output file
                            'Check if we have information on file
                            If OrderFileNumbers.ContainsKey(orderid) Then
                                Writer.WriteStartElement("OrderItems")
                                orderFileNumber = OrderFileNumbers(orderid)
                                'Check for paged results
                                Y = 1
                                ' Reads every page of this order's items, P = 1, 2, ... until a
                                ' file is missing, and copies each OrderItem element, so paged
                                ' items end up together under one OrderItems.
                                Do While True
                                    Path = TempDirectory & "\" & OutBasename & "_details_" & orderFileNumber & "_" & Y & ".xml"
                                    If Not File.Exists(Path) Then Exit Do
                                    Using sr2 As TextReader = New StreamReader(Path, Encoding.UTF8)
                                        document = New XPathDocument(sr2)
                                        xmlNavigator = document.CreateNavigator
                                        nsMgr = New XmlNamespaceManager(xmlNavigator.NameTable)
                                        nsMgr.AddNamespace("amazon", "https://mws.amazonservices.com/Orders/2013-09-01")
                                        Dim SubList As XPathNodeIterator = xmlNavigator.Select("//amazon:OrderItem", nsMgr)
                                        While SubList.MoveNext
                                            Writer.WriteNode(SubList.Current, True)
                                        End While
                                    End Using
                                    Y += 1
                                Loop
                                Writer.WriteEndElement()
                            End If
                            Writer.WriteEndElement()
                        End While
                    End Using
                    orderNum += 1
                Loop
                Writer.WriteEndElement()
            Finally
                If Not (Writer Is Nothing) Then Writer.Dispose()
            End Try
        End Sub

#End Region

#Region " IUploadInventory Members "

        ''' <summary>
        ''' Sends one Inventory feed covering every row of ProductAvailability; each row supplies
        ''' SKU and Quantity. The feed is written to inventory-export-request.xml in TempDirectory
        ''' and submitted from that same open stream. The service's reply is saved as
        ''' inventory-export-response.xml.
        ''' </summary>
        Public Sub UploadInventory(ByVal ProductAvailability As System.Data.DataTable) Implements IUploadInventory.UploadInventory
            Using FileStream As New FileStream(TempDirectory & "\inventory-export-request.xml", FileMode.Create)
                Dim ExportQuantity As Boolean = CBoolean(Template.GetOption("Inventory", "ExportQuantity"), False, False)
                Dim config As New mws.MarketplaceWebServiceConfig
                ' One trailing slash is removed from the template URL before it becomes the
                ' service URL; a URL without one is used as is.
                config.ServiceURL = If(Right(Template.Url, 1) = "/", Left(Template.Url, Len(Template.Url) - 1), Template.Url)
                Dim serviceClient As New mws.MarketplaceWebServiceClient( _
                    Template.Username, _
                    Template.Password, _
                    "JaltaLor!", _
                    GetACCTivateVersion.ToString, _
                    config)

                Dim feedSubmitRequest As New mws.Model.SubmitFeedRequest
                Dim feedSubmitResponse As mws.Model.SubmitFeedResponse

                'Set up the request parameters
                Dim TempString As String = Me.Template.GetOption("Source", "MerchantID")
                ' As elsewhere, SellerID overrides MerchantID. The chosen value is also written as
                ' the feed's MerchantIdentifier below.
                If TempString <> "" Then feedSubmitRequest.Merchant = TempString
                TempString = Me.Template.GetOption("Source", "SellerID")
                If TempString <> "" Then feedSubmitRequest.Merchant = TempString
                TempString = Me.Template.GetOption("Source", "MarketplaceIDs")
                ' The list object is always created, so an unset MarketplaceIDs option sends an
                ' empty list.
                feedSubmitRequest.MarketplaceIdList = New mws.Model.IdList
                If TempString <> "" Then
                    Dim Pieces() As String = Split(TempString, ",")
                    For X As Integer = 0 To UBound(Pieces)
                        feedSubmitRequest.MarketplaceIdList.Id.Add(Trim(Pieces(X)))
                    Next
                End If
                feedSubmitRequest.PurgeAndReplace = False

                Using Writer As New XmlTextWriter(FileStream, Encoding.UTF8)
                    Writer.WriteStartDocument()
                    Writer.WriteStartElement("AmazonEnvelope")
                    Writer.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
                    Writer.WriteAttributeString("xsi", "noNamespaceSchemaLocation", Nothing, "amzn-envelope.xsd")

                    Writer.WriteStartElement("Header")
                    Writer.WriteStartElement("DocumentVersion")
                    Writer.WriteValue("1.01")
                    Writer.WriteEndElement()
                    Writer.WriteStartElement("MerchantIdentifier")
                    Writer.WriteValue(feedSubmitRequest.Merchant)
                    Writer.WriteEndElement()
                    Writer.WriteEndElement()

                    Writer.WriteStartElement("MessageType")
                    Writer.WriteValue("Inventory")
                    Writer.WriteEndElement()

                    ' MessageID numbers the messages 1, 2, 3, ... in row order, one message per
                    ' DataRow.
                    Dim MessageIndex As Integer = 1
                    For Each row As DataRow In ProductAvailability.Rows
                        Writer.WriteStartElement("Message")

                        Writer.WriteStartElement("MessageID")
                        Writer.WriteValue(CStr(MessageIndex))
                        Writer.WriteEndElement()

                        Writer.WriteStartElement("OperationType")
                        Writer.WriteValue("Update")
                        Writer.WriteEndElement()

                        Writer.WriteStartElement("Inventory")

                        Writer.WriteStartElement("SKU")
                        Writer.WriteValue(row("SKU"))
                        Writer.WriteEndElement()

                        'Non-U.S. sites, or U.S. sites set to export quantity, send Quantity; otherwise Available is sent.
                        Dim Qty As Decimal = Math.Floor(CDec(row("Quantity")))
                        ' CountryEdition comes from the session company, so every row in one call
                        ' takes the same branch unless the session changes.
                        If Session.Company.CountryEdition <> "US" OrElse ExportQuantity Then
                            Writer.WriteStartElement("Quantity")
                            Writer.WriteValue(CStr(Qty))
                            Writer.WriteEndElement()
                        Else
                            Writer.WriteStartElement("Available")
                            ' Available is "true" only when the floored quantity is above zero, so
                            ' zero, a fraction below one and negative stock all give "false".
                            Writer.WriteValue(If(Qty > 0, "true", "false"))
                            Writer.WriteEndElement()
                        End If

                        Writer.WriteEndElement()
                        Writer.WriteEndElement()

                        MessageIndex += 1
                    Next
                    Writer.WriteEndElement()
                    ' Flush pushes the buffered XML into FileStream before the stream is rewound;
                    ' without it, the MD5 and the upload could miss the end of the feed.
                    Writer.Flush()

                    ' The stream is rewound twice. CalculateContentMD5 reads it to the end, so it
                    ' must start at 0, and SubmitFeed must then read the same bytes again from the
                    ' start so they match the MD5 sent with them.
                    FileStream.Position = 0
                    feedSubmitRequest.FeedType = "_POST_INVENTORY_AVAILABILITY_DATA_"
                    feedSubmitRequest.FeedContent = FileStream
                    feedSubmitRequest.ContentMD5 = mws.MarketplaceWebServiceClient.CalculateContentMD5(feedSubmitRequest.FeedContent)
                    FileStream.Position = 0
                    ' The submit happens inside the writer's Using block, so the stream is still
                    ' open; disposing the writer closes it afterward. Only the submit reply is
                    ' saved here, not the result of processing the feed.
                    feedSubmitResponse = serviceClient.SubmitFeed(feedSubmitRequest)
                    Using SW As New StreamWriter(TempDirectory & "\inventory-export-response.xml", False, System.Text.Encoding.UTF8)
                        SW.Write(feedSubmitResponse.ToXML)
                    End Using
                End Using
            End Using
        End Sub

#End Region

#Region " IUploadShipmentTracking Members "

        ''' <summary>
        ''' Sends one OrderFulfillment feed with one message per package. Each message gives the
        ''' Amazon order, package ID, UTC ship date, carrier, service and tracking number, plus the
        ''' order lines packed in that package. Item rows are matched to packages through
        ''' GUIDShipmentPack. As in UploadInventory, the feed is kept in shipment-export-request.xml
        ''' and the reply in shipment-export-response.xml.
        ''' </summary>
        Public Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
            ' Called before any rows are read, so the package and item views below reflect
            ' whatever it hides.
            TrackingNumbers.HideShipmentsWithEmptyPackages(m_State)
            Using FileStream As New FileStream(TempDirectory & "\shipment-export-request.xml", FileMode.Create)
                ' Carrier codes that each package's carrier is checked against and that are listed
                ' in the warning text. A package whose carrier is not in this list is still sent.
                Dim Carriers() As String = { _
                "USPS", _
                "UPS", _
                "FedEx", _
                "DHL", _
                "Fastway", _
                "GLS", _
                "GO!", _
                "Hermes Logistik Gruppe", _
                "Royal Mail", _
                "Parcelforce", _
                "City Link", _
                "TNT", _
                "Target", _
                "SagawaExpress", _
                "NipponExpress", _
                "YamatoTransport", _
                "DHL Global Mail", _
                "UPS Mail Innovations", _
                "FedEx SmartPost", _
                "OSM", _
                "OnTrac", _
                "Streamlite", _
                "Newgistics", _
                "Canada Post", _
                "Blue Package"}

                ' Keeps only item rows with a non-empty WebOrderLineID, since that value becomes
                ' AmazonOrderItemCode. Sorting on GUIDShipmentPack is what lets FindRows below
                ' look items up by that key.
                Dim View As New DataView(TrackingNumbers.Items, "ISNULL(WebOrderLineID, '') <> ''", "GUIDShipmentPack", DataViewRowState.CurrentRows)

                Dim config As New mws.MarketplaceWebServiceConfig
                config.ServiceURL = If(Right(Template.Url, 1) = "/", Left(Template.Url, Len(Template.Url) - 1), Template.Url)
                Dim serviceClient As New mws.MarketplaceWebServiceClient( _
                    Template.Username, _
                    Template.Password, _
                    "JaltaLor!", _
                    GetACCTivateVersion.ToString, _
                    config)

                Dim feedSubmitRequest As New mws.Model.SubmitFeedRequest
                Dim feedSubmitResponse As mws.Model.SubmitFeedResponse

                'Set up the request parameters
                Dim TempString As String = Me.Template.GetOption("Source", "MerchantID")
                If TempString <> "" Then feedSubmitRequest.Merchant = TempString
                TempString = Me.Template.GetOption("Source", "SellerID")
                If TempString <> "" Then feedSubmitRequest.Merchant = TempString
                TempString = Me.Template.GetOption("Source", "MarketplaceIDs")
                feedSubmitRequest.MarketplaceIdList = New mws.Model.IdList
                If TempString <> "" Then
                    Dim Pieces() As String = Split(TempString, ",")
                    For X As Integer = 0 To UBound(Pieces)
                        feedSubmitRequest.MarketplaceIdList.Id.Add(Trim(Pieces(X)))
                    Next
                End If
                feedSubmitRequest.PurgeAndReplace = False

                Using Writer As New XmlTextWriter(FileStream, Encoding.UTF8)
                    Writer.WriteStartDocument()
                    Writer.WriteStartElement("AmazonEnvelope")
                    Writer.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
                    Writer.WriteAttributeString("xsi", "noNamespaceSchemaLocation", Nothing, "amzn-envelope.xsd")

                    Writer.WriteStartElement("Header")
                    Writer.WriteStartElement("DocumentVersion")
                    Writer.WriteValue("1.01")
                    Writer.WriteEndElement()
                    Writer.WriteStartElement("MerchantIdentifier")
                    Writer.WriteValue(feedSubmitRequest.Merchant)
                    Writer.WriteEndElement()
                    Writer.WriteEndElement()

                    Writer.WriteStartElement("MessageType")
                    Writer.WriteValue("OrderFulfillment")
                    Writer.WriteEndElement()

                    Dim MessageIndex As Integer = 1
                    Dim Carrier As String
                    ' Packages are read through their DefaultView, so any filter or sort on that
                    ' view decides which packages are sent and in what order.
                    For Each PackageView As DataRowView In TrackingNumbers.Packages.DefaultView
                        Dim row As DataRow = PackageView.Row
                        Writer.WriteStartElement("Message")

                        Writer.WriteStartElement("MessageID")
                        Writer.WriteValue(CStr(MessageIndex))
                        Writer.WriteEndElement()

                        Writer.WriteStartElement("OrderFulfillment")

                        Writer.WriteStartElement("AmazonOrderID")
                        Writer.WriteValue(row("WebOrderNumber"))
                        Writer.WriteEndElement()

                        Writer.WriteStartElement("MerchantFulfillmentID")
                        ' PackageID is sent as the merchant's fulfillment ID, so each package
                        ' becomes a separate fulfillment of the same Amazon order.
                        Writer.WriteValue(row("PackageID"))
                        Writer.WriteEndElement()

                        Writer.WriteStartElement("FulfillmentDate")
                        ' A null ShipmentDate leaves FulfillmentDate empty. Otherwise the date is
                        ' converted to UTC and written in sortable form with a Z suffix; for
                        ' example, 09:30:00 local time in a UTC-5 zone becomes 14:30:00Z.
                        If Not IsDBNull(row("ShipmentDate")) Then Writer.WriteValue(CDate(row("ShipmentDate")).ToUniversalTime.ToString("s") & "Z")
                        Writer.WriteEndElement()

                        Writer.WriteStartElement("FulfillmentData")

                        ' Concatenating "" turns a DBNull carrier into an empty string so the
                        ' checks below can run.
                        Carrier = row("Carrier") & ""
                        ' A blank or unrecognized carrier only logs a warning; the message is
                        ' still written with that carrier code.
                        If Trim(Carrier) = "" Then
                            Log.LogNote("Amazon order '" & row("WebOrderNumber") & "' may not be marked as fulfilled because " & _
                            "carrier is blank for package '" & row("PackageID") & "' of order '" & row("OrderNumber") & "'.  " & _
                            "Valid carrier codes are: " & Join(Carriers, ", "), Log.EntryType.WarningNote, False, Nothing, False)
                        ElseIf Not Carriers.ContainsThis(Carrier, True) Then
                            Log.LogNote("Amazon order '" & row("WebOrderNumber") & "' may not be marked as fulfilled because " & _
                            "carrier is not in list of valid carrier codes for package '" & row("PackageID") & "' of order '" & row("OrderNumber") & "'.  " & _
                            "Valid carrier codes are: " & Join(Carriers, ", "), Log.EntryType.WarningNote, False, Nothing, False)
                        End If
                        Writer.WriteStartElement("CarrierCode")
                        Writer.WriteValue(Carrier)
                        Writer.WriteEndElement()

                        Writer.WriteStartElement("ShippingMethod")
                        Writer.WriteValue(row("CarrierService"))
                        Writer.WriteEndElement()

                        Writer.WriteStartElement("ShipperTrackingNumber")
                        Writer.WriteValue(row("TrackingNumber"))
                        Writer.WriteEndElement()

                        Writer.WriteEndElement()

                        ' Finds the items in this package by its GUIDShipmentPack. A package with
                        ' no matching items produces a message with no Item elements.
                        For Each ItemView As DataRowView In View.FindRows(row("GUIDShipmentPack"))
                            Writer.WriteStartElement("Item")

                            Writer.WriteStartElement("AmazonOrderItemCode")
                            Writer.WriteValue(ItemView("WebOrderLineID"))
                            Writer.WriteEndElement()

                            Writer.WriteStartElement("Quantity")
                            Writer.WriteValue(CStr(CLng2(ItemView("Quantity"), 0)))
                            Writer.WriteEndElement()

                            Writer.WriteEndElement()
                        Next

                        Writer.WriteEndElement()

                        Writer.WriteEndElement()

                        MessageIndex += 1
                    Next

                    Writer.WriteEndElement()
                    Writer.Flush()

                    FileStream.Position = 0
                    feedSubmitRequest.FeedType = "_POST_ORDER_FULFILLMENT_DATA_"
                    feedSubmitRequest.FeedContent = FileStream
                    feedSubmitRequest.ContentMD5 = mws.MarketplaceWebServiceClient.CalculateContentMD5(feedSubmitRequest.FeedContent)
                    FileStream.Position = 0
                    feedSubmitResponse = serviceClient.SubmitFeed(feedSubmitRequest)
                    Using SW As New StreamWriter(TempDirectory & "\shipment-export-response.xml", False, System.Text.Encoding.UTF8)
                        SW.Write(feedSubmitResponse.ToXML)
                    End Using
                End Using
            End Using
        End Sub

#End Region

        ''' <summary>
        ''' Gives each connector its own lock object. New String creates a separate instance,
        ''' whereas a string literal would be interned and shared with every other connector.
        ''' </summary>
        Public Sub New(ByVal State As ConnectorState)
            MyBase.New(State)
            MonitorObject = New String(" "c, 1)
        End Sub

#Region " Connector Implementation "

        Private XmlRpc As New XmlRpc
        ''' <summary>
        ''' Lock and wait target shared by the download methods and Cancel.
        ''' </summary>
        Private MonitorObject As String
        ''' <summary>
        ''' Set by Cancel and checked after every web attempt; nothing in this class resets it.
        ''' </summary>
        Private m_Cancel As Boolean

        ''' <summary>
        ''' Sets the flag before taking the lock, so a download that is inside a web call sees it as
        ''' soon as the call returns. Cancel then waits for the lock, which a download gives up only
        ''' inside Monitor.Wait or when it finishes. The Pulse wakes a throttling wait at once.
        ''' </summary>
        Public Overrides Sub Cancel()
            m_Cancel = True
            SyncLock MonitorObject
                XmlRpc.Cancel()
                Monitor.Pulse(MonitorObject)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Store type name reported for this connector.
        ''' </summary>
        Public Overrides ReadOnly Property WebStoreType() As String
            Get
                Return "Amazon"
            End Get
        End Property


#End Region

    End Class
End Namespace
