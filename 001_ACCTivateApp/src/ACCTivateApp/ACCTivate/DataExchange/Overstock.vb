' Connects the ACCTivate data-exchange framework to a shopping web service that takes XML by HTTP
' POST. Each request names its operation both in the body and in a SapiMethodName header. Every
' request carries the merchant key and authentication key, which are kept in the connector
' template's username and password. Replies go through CheckForError, which turns a Failure
' element into an ACCTivateException. IsAuthorized is the only code that fills in the
' authentication key, and the three upload paths send their entries in numbered batches of 100.
' The two small classes at the end plug a sales-order type carrying a store location into the
' document collection.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Namespace ACCTivateApp.ACCTivate.DataExchange
    Public Class OverstockConnector
        Inherits ShoppingCartConnector
        Implements IAuthorization
        Implements IDownloadOrdersByDateRange
        Implements IDownloadOrders
        Implements IUploadInventory
        Implements IUploadShipments
        Implements IUploadOrderAcknowledgments
        ''' <summary>
        ''' Set by Cancel and never cleared here. It is read only after each upload batch's reply
        ''' has been checked, so a cancel lets the batch already posted finish and then throws
        ''' ACCTivateCancelException.
        ''' </summary>
        Private m_Canceled As Boolean

        Public Sub New(State As ConnectorState)
            MyBase.New(State)
            m_XmlRpc = New XmlRpc
        End Sub
        Public Overrides ReadOnly Property WebStoreType As String
            Get
                Return "Overstock"
            End Get
        End Property

        ''' <summary>
        ''' Passes the cancel to the base class and to the XmlRpc client as well as setting the
        ''' flag, so a request in flight and the batch loops both see it.
        ''' </summary>
        Public Overrides Sub Cancel()
            MyBase.Cancel()
            m_Canceled = True
            m_XmlRpc.Cancel()
        End Sub

        ''' <summary>
        ''' The single HTTP client for every post. It is created in the constructor and also reached
        ''' by Cancel.
        ''' </summary>
        Private m_XmlRpc As XmlRpc

        ''' <summary>
        ''' The key is stored in the template's password field, so setting it changes the template
        ''' in memory only. IsAuthorized writes it back with Template.Update.
        ''' </summary>
        Private Property AuthenticationKey As String
            Get
                Return m_State.Template.Password
            End Get
            Set(value As String)
                m_State.Template.Password = value
            End Set
        End Property
        Private ReadOnly Property MerchantKey As String
            Get
                Return m_State.Template.Username
            End Get
        End Property
        ''' <summary>
        ''' Binds the prefix o to the service namespace. Every XPath in this class uses o:, so each
        ''' parser or manager must get this call before selecting, or no query matches anything.
        ''' </summary>
        Private Sub AddNamespaces(Namespaces As XmlNamespaceManager)
            Namespaces.AddNamespace("o", "http://www.overstock.com/shoppingApi")
        End Sub

        ''' <summary>
        ''' A new dictionary is built for each call, holding only the operation name the service
        ''' expects in the SapiMethodName header.
        ''' </summary>
        Private Function Header(SapiMethodName As String) As Dictionary(Of String, String)
            Dim headers As New Dictionary(Of String, String)
            headers.Add("SapiMethodName", SapiMethodName)
            Return headers
        End Function

        ''' <summary>
        ''' Works in two stages. With a stored key, it probes the service with a product-status
        ''' query for a fixed placeholder SKU and looks only for a Failure element, not at the
        ''' product result. If the key is empty or the probe fails, it requests fresh credentials,
        ''' saves the returned key to the template, logs the login URL for the user and returns
        ''' False. Authorization is therefore finished outside this call, and a later call's probe
        ''' decides the result.
        ''' </summary>
        Public Function IsAuthorized() As Boolean Implements IAuthorization.IsAuthorized
            If AuthenticationKey <> "" Then
                Dim statusRequest As String = "<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & _
                    "<Request xmlns=""http://www.overstock.com/shoppingApi"">" & _
                    "<MerchantKey>" & HttpUtility.HtmlEncode(MerchantKey) & "</MerchantKey>" & _
                    "<AuthenticationKey>" & HttpUtility.HtmlEncode(AuthenticationKey) & "</AuthenticationKey>" & _
                    "<GetProductStatus2>" & _
                    "<VendorSku>XYZ123ABC</VendorSku>" & _
                    "</GetProductStatus2>" & _
                    "</Request>"
                Dim responseXml As String = m_XmlRpc.PostRequestReturnString(m_State.Template.Url, statusRequest, m_State, "validate_credentials", "text/xml", Header("GetProductStatus2"), "", "", False, 0)
                Dim parser As New XPathParser(responseXml)
                AddNamespaces(parser.Namespaces)
                ' ThrowException is False so that a rejected key falls through to requesting new
                ' credentials instead of aborting.
                If CheckForError(parser, False) = "" Then
                    Return True
                End If
            End If

            Dim request As String = "<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & _
                "<Request xmlns=""http://www.overstock.com/shoppingApi"">" & _
                    "<MerchantKey>" & HttpUtility.HtmlEncode(MerchantKey) & "</MerchantKey>" & _
                    "<GetCredentials />" & _
                "</Request>"

            Dim response As String = m_XmlRpc.PostRequestReturnString(m_State.Template.Url, request, m_State, "get_credentials", "text/xml", Header("GetCredentials"), "", "", False, 0)
            Dim responseParser As New XPathParser(response)
            AddNamespaces(responseParser.Namespaces)
            ' Here a failure does throw, since without a credentials reply there is no key to
            ' store and no URL to show.
            CheckForError(responseParser)
            AuthenticationKey = responseParser.GetValue("/o:Response/o:GetCredentialsResponse/o:AuthenticationKey")
            ' The new key is written back through Template.Update in a session opened just for
            ' this save.
            Using Session = m_State.Session.User.OpenSession(15)
                m_State.Template.Update(Session)
            End Using
            Dim loginUrl As String = responseParser.GetValue("/o:Response/o:GetCredentialsResponse/o:LoginUrl")
            m_State.Log.LogNote("Please open the below URL into a web browser (or double click) and follow instructions to authorize the webservice connection.", Log.EntryType.InformationNote, False, Nothing, False)
            m_State.Log.LogNote(loginUrl, Log.EntryType.InformationNote, False, Nothing, False)
            Return False
        End Function

        ''' <summary>
        ''' Returns the raw GetOrders2 reply text, neither parsed nor checked for a Failure element.
        ''' Both DownloadOrders overloads load and filter it.
        ''' </summary>
        Public Function GetOrders() As String
            Dim request As String = "<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & _
                "<Request xmlns=""http://www.overstock.com/shoppingApi"">" & _
                "<MerchantKey>" & HttpUtility.HtmlEncode(MerchantKey) & "</MerchantKey>" & _
                    "<AuthenticationKey>" & HttpUtility.HtmlEncode(AuthenticationKey) & "</AuthenticationKey>" & _
                "<GetOrders2 />" & _
                "</Request>"
            Return m_XmlRpc.PostRequestReturnString(m_State.Template.Url, request, m_State, "get_orders_2", "text/xml", Header("GetOrders2"), "", "", False, 0)
        End Function
        ''' <summary>
        ''' Filtering is done here, not by the service: GetOrders always downloads the full
        ''' GetOrders2 list, and the orders dated out of the range are dropped from it. An order whose
        ''' date fails to parse is kept. A missing start or end bound leaves that side open.
        ''' </summary>
        Public Sub DownloadOrders(StartOrderDate As Date?, EndOrderDate As Date?, OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
            ' Order nodes are collected here and removed only after the loop, so the tree is not
            ' changed while the iterator is still walking it.
            Dim toDelete As New List(Of XPathNavigator)
            Dim response As String = GetOrders()

            Dim document As New XmlDocument
            document.LoadXml(response)
            Dim nav As XPathNavigator = document.CreateNavigator
            Dim namespaces As New XmlNamespaceManager(document.NameTable)
            AddNamespaces(namespaces)
            ' The path starts at a Result root. If the reply has any other root, nothing is
            ' selected and the document is written out unchanged.
            Dim iter As XPathNodeIterator = nav.Select("/o:Result/o:GetOrders2Response/o:Order/o:Date", namespaces)
            For Each dateNode As XPathNavigator In iter
                Dim tempDate As Date
                ' Both bounds are strict, so an order dated exactly at the start or end is kept.
                ' For example, if the end is midnight and a parsed order date carries a later time
                ' that same day, tempDate is greater than the end and the order is dropped. The
                ' ElseIf queues each order at most once.
                If Common.TryParseDate(dateNode.Value, "", CultureInfo.InvariantCulture, tempDate) Then
                    If StartOrderDate.HasValue AndAlso tempDate < StartOrderDate.Value Then
                        ' ".." moves from the Date node to its Order parent, so the whole order is
                        ' removed, not just the date.
                        toDelete.Add(dateNode.SelectSingleNode(".."))
                    ElseIf EndOrderDate.HasValue AndAlso tempDate > EndOrderDate.Value Then
                        toDelete.Add(dateNode.SelectSingleNode(".."))
                    End If
                End If
            Next
            For Each nodeToDelete In toDelete
                nodeToDelete.DeleteSelf()
            Next

            ' The whole remaining document is written, including everything outside the Order
            ' elements.
            m_State.WriteFile(OutBasename & ".xml", document.OuterXml)
        End Sub

        'For backwards compatibility
        Public Sub DownloadOrders(OrderNumbers As List(Of String), OutBasename As String) Implements IDownloadOrders.DownloadOrders
            ' Follows the same collect-then-delete pattern as the date-range overload, but keys on
            ' each order's Id.
            Dim toDelete As New List(Of XPathNavigator)
            Dim response As String = GetOrders()

            Dim document As New XmlDocument
            document.LoadXml(response)
            Dim nav As XPathNavigator = document.CreateNavigator
            Dim namespaces As New XmlNamespaceManager(document.NameTable)
            AddNamespaces(namespaces)
            Dim iter As XPathNodeIterator = nav.Select("/o:Result/o:GetOrders2Response/o:Order/o:Id", namespaces)
            For Each idNode As XPathNavigator In iter
                ' The match is exact and case-sensitive. An empty OrderNumbers list marks every order
                ' for removal.
                If Not OrderNumbers.Contains(idNode.Value) Then
                    toDelete.Add(idNode.SelectSingleNode(".."))
                End If
            Next
            For Each nodeToDelete In toDelete
                nodeToDelete.DeleteSelf()
            Next
            m_State.WriteFile(OutBasename & ".xml", document.OuterXml)
        End Sub

        ''' <summary>
        ''' Works in two passes over the same rows. The first pass maps each SKU to service
        ''' identifiers through LookupSkus, in batches of 100. The second pass sends quantities only
        ''' for mappings flagged as options, also in batches of 100. For example, 250 rows give
        ''' lookups numbered 1, 2 and 3 holding 100, 100 and 50 SKUs. A SKU whose only mapping is at
        ''' product level gets no quantity update.
        ''' </summary>
        Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
            Dim optionStringBuilder As New StringBuilder
            Dim skuStringBuilder As New StringBuilder
            Dim skuReqNumber As Int32
            Dim optionReqNumber As Int32
            Dim i As Integer

            ' Holds one row per mapping. A single SKU can have several rows: one product-level row
            ' and any number of option rows.
            Dim toOverstockID As New DataTable
            toOverstockID.Columns.Add("ACCTivateID", GetType(String))
            toOverstockID.Columns.Add("OverstockID", GetType(String))
            toOverstockID.Columns.Add("Option", GetType(Boolean))
            ' The view is sorted on ACCTivateID because FindDataRows searches by the sort key. It
            ' is built while the table is empty and picks up the rows LookupSkus adds later.
            Dim skuView As New DataView(toOverstockID, "", "ACCTivateID", DataViewRowState.CurrentRows)

            skuReqNumber = 0
            i = 1
            For Each row As DataRow In ProductAvailability.Rows
                skuStringBuilder.Append("<VendorSku>" & HttpUtility.HtmlEncode(row("SKU")) & "</VendorSku>")

                skuReqNumber += 1
                If skuReqNumber >= 100 Then
                    Me.LookupSkus(toOverstockID, skuStringBuilder.ToString, i)
                    skuStringBuilder.Clear()
                    i += 1
                    skuReqNumber = 0
                End If
            Next
            ' Sends the remainder batch. An empty table sends no lookup at all.
            If skuReqNumber > 0 Then
                Me.LookupSkus(toOverstockID, skuStringBuilder.ToString, i)
                skuStringBuilder.Clear()
            End If

            optionReqNumber = 0
            ' Numbering restarts, so update requests are named update_quantity-1 onward,
            ' independent of the lookup numbering.
            i = 1
            For Each row As DataRow In ProductAvailability.Rows
                ' The match is an exact SKU lookup. A SKU the service returned nothing for finds
                ' no rows and is skipped.
                For Each foundRow As DataRow In skuView.FindDataRows(row("SKU"))
                    If CBool(foundRow("Option")) Then
                        ' Math.Floor drops the fraction toward negative infinity, so 7.9 is sent
                        ' as 7 and -0.5 as -1.
                        optionStringBuilder.Append("<Option>" & _
                            "<OptionSku>" & HttpUtility.HtmlEncode(CStr(foundRow("OverstockID"))) & "</OptionSku>" & _
                            "<Quantity>" & CStr(Math.Floor(row("Quantity"))) & "</Quantity>" & _
                        "</Option>")

                        ' Counts option entries, not product rows, so one product with many
                        ' options can fill a batch by itself.
                        optionReqNumber += 1
                        If optionReqNumber >= 100 Then
                            Me.SendOptionInventory(optionStringBuilder.ToString, i)
                            optionStringBuilder.Clear()
                            i += 1
                            optionReqNumber = 0
                        End If
                    End If
                Next
            Next
            If optionReqNumber > 0 Then
                Me.SendOptionInventory(optionStringBuilder.ToString, i)
                optionStringBuilder.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Posts one GetProductStatus2 batch and throws on Failure. It then re-parses its own
        ''' request text to recover the SKUs in order and pairs each one with the reply's Product
        ''' elements by position. This relies on the service answering in request order. Pairing
        ''' stops at whichever list is shorter.
        ''' </summary>
        Private Sub LookupSkus(ToOverstockID As DataTable, SKUs As String, RequestNumber As Integer)
            Dim request As New StringBuilder
            request.Append("<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & _
                    "<Request xmlns=""http://www.overstock.com/shoppingApi"">" & _
                        "<MerchantKey>" & HttpUtility.HtmlEncode(MerchantKey) & "</MerchantKey>" & _
                        "<AuthenticationKey>" & HttpUtility.HtmlEncode(AuthenticationKey) & "</AuthenticationKey>" & _
                        "<GetProductStatus2>")
            request.Append(SKUs)
            request.Append("</GetProductStatus2></Request>")

            Dim requestString As String = request.ToString
            Dim response As String = m_XmlRpc.PostRequestReturnString(m_State.Template.Url, requestString, m_State, "get_product_status_2-" & RequestNumber, "text/xml", Header("GetProductStatus2"), "", "", False, 0)
            Dim responseParser As New XPathParser(response)
            AddNamespaces(responseParser.Namespaces)
            CheckForError(responseParser)

            Dim requestParser As New XPathParser(requestString)
            AddNamespaces(requestParser.Namespaces)
            ' Uses the response parser's namespace manager. That works because both managers bind
            ' the same o prefix.
            Dim requestIter As XPathNodeIterator = requestParser.Nav.Select("/o:Request/o:GetProductStatus2/o:VendorSku", responseParser.Namespaces)
            Dim responseIter As XPathNodeIterator = responseParser.Nav.Select("/o:Response/o:GetProductStatus2Response/o:Product", responseParser.Namespaces)
            While requestIter.MoveNext AndAlso responseIter.MoveNext
                Dim overstockID As String
                Dim acctivateID As String

                overstockID = Common.GetXPathValue(responseIter.Current, "o:ProductSku", responseParser.Namespaces)
                ' An empty ProductSku adds no product row, but the product's options are still
                ' read below.
                If overstockID <> "" Then
                    Dim skuRow As DataRow = ToOverstockID.NewRow
                    skuRow("ACCTivateID") = requestIter.Current.Value
                    skuRow("OverstockID") = overstockID
                    skuRow("Option") = False
                    ToOverstockID.Rows.Add(skuRow)
                End If

                ' Option rows are keyed by the option's own VendorSku from the reply, which may
                ' differ from the SKU that was requested.
                Dim optionIter As XPathNodeIterator = responseParser.Select(responseIter.Current, "o:Options/o:Option")
                While optionIter.MoveNext
                    overstockID = Common.GetXPathValue(optionIter.Current, "o:OptionSku", responseParser.Namespaces)
                    acctivateID = Common.GetXPathValue(optionIter.Current, "o:VendorSku", responseParser.Namespaces)
                    ' Both identifiers must be present, or the option is left out of the mapping.
                    If overstockID <> "" AndAlso acctivateID <> "" Then
                        Dim skuRow As DataRow = ToOverstockID.NewRow
                        skuRow("ACCTivateID") = acctivateID
                        skuRow("OverstockID") = overstockID
                        skuRow("Option") = True
                        ToOverstockID.Rows.Add(skuRow)
                    End If
                End While
            End While
        End Sub

        ''' <summary>
        ''' Wraps the option entries in UpdateQuantity, posts them and throws on Failure. Only after
        ''' that does it honor a cancel, so the batch just sent has already been accepted.
        ''' </summary>
        Private Sub SendOptionInventory(Quantities As String, RequestNumber As Integer)
            Dim request As New StringBuilder
            request.Append("<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & _
                    "<Request xmlns=""http://www.overstock.com/shoppingApi"">" & _
                        "<MerchantKey>" & HttpUtility.HtmlEncode(MerchantKey) & "</MerchantKey>" & _
                        "<AuthenticationKey>" & HttpUtility.HtmlEncode(AuthenticationKey) & "</AuthenticationKey>" & _
                        "<UpdateQuantity>")
            request.Append(Quantities)
            request.Append("</UpdateQuantity></Request>")

            Dim response As String = m_XmlRpc.PostRequestReturnString(m_State.Template.Url, request.ToString, m_State, "update_quantity-" & RequestNumber, "text/xml", Header("UpdateQuantity"), "", "", False, 0)
            Dim parser As New XPathParser(response)
            AddNamespaces(parser.Namespaces)
            CheckForError(parser)

            If m_Canceled Then
                Throw New ACCTivateCancelException("Operation was canceled by the user.")
            End If
        End Sub

        ''' <summary>
        ''' Converts to UTC before keeping only the date, so the day can shift. For example, at five
        ''' hours behind UTC, 21:00 local becomes 02:00 UTC the next day, and the next day's date is
        ''' sent. A value of unspecified kind is treated as local by ToUniversalTime. Nothing gives
        ''' an empty string.
        ''' </summary>
        Public Overrides Function FormatDate(Value As Date?) As String
            If Value.HasValue Then
                'Convert to UTC
                Dim utcTime As Date = Value.Value
                utcTime = utcTime.ToUniversalTime
                Return utcTime.ToString("yyyy'-'MM'-'dd")
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Emits one InvoiceLine per item that has a WebOrderLineID. Each line repeats its
        ''' shipment's carrier, date and number along with its package's tracking number. Batches
        ''' count lines, not shipments, so 230 qualifying items give three requests of 100, 100 and
        ''' 30.
        ''' </summary>
        Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
            Dim request As New StringBuilder

            TrackingNumbers.HideShipmentsWithEmptyPackages(m_State)
            Dim reqCount As Int32 = 0
            Dim reqNumber As Integer = 1
            For Each row As DataRowView In TrackingNumbers.Shipments.DefaultView
                Dim Shipment As DataRow = row.Row
                For Each row2 As DataRowView In TrackingNumbers.FindPackagesByShipment(Shipment)
                    Dim package As DataRowView = row2
                    For Each row3 As DataRowView In TrackingNumbers.FindItemsByPackage(package)
                        Dim item As DataRowView = row3
                        ' Appending an empty string makes a missing value compare as empty, so
                        ' items not tied to a web order line are skipped.
                        If item("WebOrderLineID") & "" <> "" Then
                            request.Append("<InvoiceLine>" & _
                                "<Id>" & item("WebOrderLineID") & "</Id>" & _
                                "<Quantity>" & CStr(item("Quantity")) & "</Quantity>" & _
                                "<Shipment>" & _
                                    "<CarrierCode>" & Shipment("Carrier") & "</CarrierCode>" & _
                                    "<ShipDate>" & Me.FormatDate(Common.IfNull(Shipment("ShipmentDate"), Nothing, Nothing)) & "</ShipDate>" & _
                                    "<TrackingNumber>" & package("TrackingNumber") & "</TrackingNumber>" & _
                                    "<PartnerInvoiceNumber>" & Shipment("ShipmentNumber") & "</PartnerInvoiceNumber>" & _
                                "</Shipment>" & _
                            "</InvoiceLine>")

                            'Need to send a lot of them at a time because too many HTTP requests seems to take too long which greatly slows down the sync process
                            reqCount += 1
                            If reqCount >= 100 Then
                                Me.SendShipments(request.ToString, reqNumber)
                                request.Clear()
                                reqNumber += 1
                                reqCount = 0
                            End If
                        End If
                    Next
                Next
            Next
            ' Sends the remaining lines. If no item qualified, no request is made.
            If reqCount > 0 Then
                Me.SendShipments(request.ToString, reqNumber)
                request.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Wraps the invoice lines in ConfirmShipment and posts them, throwing on Failure, then
        ''' throws the cancel exception if Cancel was called.
        ''' </summary>
        Private Sub SendShipments(Shipments As String, RequestNumber As Integer)
            Dim request As New StringBuilder
            request.Append("<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & _
                    "<Request xmlns=""http://www.overstock.com/shoppingApi"">" & _
                        "<MerchantKey>" & HttpUtility.HtmlEncode(MerchantKey) & "</MerchantKey>" & _
                        "<AuthenticationKey>" & HttpUtility.HtmlEncode(AuthenticationKey) & "</AuthenticationKey>" & _
                        "<ConfirmShipment>")
            request.Append(Shipments)
            request.Append("</ConfirmShipment></Request>")

            Dim response As String = m_XmlRpc.PostRequestReturnString(m_State.Template.Url, request.ToString, m_State, "confirm_shipment-" & RequestNumber, "text/xml", Header("ConfirmShipment"), "", "", False, 0)
            Dim parser As New XPathParser(response)
            AddNamespaces(parser.Namespaces)
            CheckForError(parser)

            If m_Canceled Then
                Throw New ACCTivateCancelException("Operation was canceled by the user.")
            End If
        End Sub

        ''' <summary>
        ''' Returns an empty string when the reply has no /o:Response/o:Failure. Otherwise it builds
        ''' a message in which the type and the message are each optional: type X with message Y
        ''' gives "Webservice returned error X: Y", and neither gives "Webservice returned error".
        ''' It throws unless ThrowException is False, in which case the caller decides what to do.
        ''' </summary>
        Private Function CheckForError(ResponseParser As XPathParser, Optional ThrowException As Boolean = True) As String
            Dim errorString As String = ""
            If ResponseParser.Exists("/o:Response/o:Failure") Then
                Dim errorMessage As String = ResponseParser.GetValue("/o:Response/o:Failure/o:Error/o:Message")
                Dim errorType As String = ResponseParser.GetValue("/o:Response/o:Failure/o:Error/o:Type")
                errorString = "Webservice returned error" & If(errorType <> "", " " & errorType, "") & If(errorMessage <> "", ": " & errorMessage, "")
                If ThrowException Then
                    Throw New ACCTivateException(errorString)
                End If
            End If
            Return errorString
        End Function

        ''' <summary>
        ''' Sends one InvoiceLineId per detail row in batches of 100, wrapped as ProcessingOrders.
        ''' Duplicate IDs are sent as they are, and an empty Details table sends nothing.
        ''' </summary>
        Public Sub UploadOrderAcknowledgments(Acknowledgments As OrderAcknowledgments) Implements IUploadOrderAcknowledgments.UploadOrderAcknowledgments
            Dim partialRequest As New StringBuilder
            Dim noBusinessDocs As Int32 = 0
            Dim reqNumber As Integer = 1
            For Each row As DataRow In Acknowledgments.Details.Rows
                partialRequest.Append("<InvoiceLineId>" & CStr(row("WebOrderLineID")) & "</InvoiceLineId>")

                'We have to do multiple HTTP requests because it takes too long if we do a lot of orders in a single request
                noBusinessDocs += 1
                If noBusinessDocs >= 100 Then
                    Me.SendOrderAcknowledgments(partialRequest.ToString, reqNumber)
                    partialRequest.Clear()
                    noBusinessDocs = 0
                    reqNumber += 1
                End If
            Next
            If noBusinessDocs > 0 Then
                Me.SendOrderAcknowledgments(partialRequest.ToString, reqNumber)
                partialRequest.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Posts one ProcessingOrders batch, throws on Failure, and checks for a cancel only after
        ''' the reply has been checked.
        ''' </summary>
        Private Sub SendOrderAcknowledgments(Acks As String, RequestNumber As Integer)
            Dim request As New StringBuilder
            request.Append("<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & _
                    "<Request xmlns=""http://www.overstock.com/shoppingApi"">" & _
                        "<MerchantKey>" & HttpUtility.HtmlEncode(MerchantKey) & "</MerchantKey>" & _
                        "<AuthenticationKey>" & HttpUtility.HtmlEncode(AuthenticationKey) & "</AuthenticationKey>" & _
                        "<ProcessingOrders>")
            request.Append(Acks)
            request.Append("</ProcessingOrders></Request>")

            Dim response As String = m_XmlRpc.PostRequestReturnString(m_State.Template.Url, request.ToString, m_State, "processing_orders-" & RequestNumber, "text/xml", Header("ProcessingOrders"), "", "", False, 0)
            Dim parser As New XPathParser(response)
            AddNamespaces(parser.Namespaces)
            CheckForError(parser)

            If m_Canceled Then
                Throw New ACCTivateCancelException("Operation was canceled by the user.")
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A sales order type that adds a StoreLocation property to the base document.
    ''' </summary>
    Public Class SalesOrderXML
        Inherits Documents.SalesOrder
        Public Property StoreLocation As String
        Public Sub New(Session As Session, SalesOrderTable As DataTable)
            MyBase.New(Session)
        End Sub
    End Class

    Public Class SalesOrdersXML
        Inherits Documents.SalesOrders
        Public Sub New(Session As Session)
            MyBase.New(Session)
        End Sub
        ''' <summary>
        ''' Overrides the factory so the collection builds SalesOrderXML objects, handing each one
        ''' the base class's order table.
        ''' </summary>
        Protected Friend Overrides Function InstantiateSalesOrder() As Documents.SalesOrder
            Return New SalesOrderXML(Session, MyBase.SalesOrderTable)
        End Function
    End Class
End Namespace
