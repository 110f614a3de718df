' Connects ACCTivate to a 3dcart store through the 3dcart SOAP web service, downloading orders and
' customers and uploading stock levels and shipment tracking. Each public operation builds a SOAP
' envelope as a string. The envelope holds the store host from StoreURL and the template password
' as userKey. It is posted through the shared m_XmlRpc client with the matching SOAPAction header,
' and the response goes to OrdersFound or one of the Check helpers, which throw on a 3dcart error
' code. Downloads save each accepted response through m_State.WriteFile; uploads send one request
' per data row and save nothing.
Imports System.IO
Imports System.Web.HttpUtility
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate.DataExchange
    ''' <summary>
    ''' Each implemented interface maps to one public method below. All of them post to the same
    ''' endpoint and differ only in the SOAP operation, the SOAPAction header and the response
    ''' element they inspect.
    ''' </summary>
    Public Class ThreeDCartConnector
        Inherits ShoppingCartConnector
        Implements IDownloadOrder
        Implements IDownloadOrdersByDateRange
        Implements IDownloadCustomer
        Implements IUploadInventory
        Implements IUploadShipments

        Public Sub New(State As ConnectorState)
            MyBase.New(State)
            ' The client must exist before any request is made; Cancel checks it for Nothing, so
            ' it tolerates a connector whose client was never set.
            m_XmlRpc = New XmlRpc
        End Sub

        Public Overrides ReadOnly Property WebStoreType() As String
            Get
                Return "3dCart"
            End Get
        End Property

        Public Overrides Sub Cancel()
            MyBase.Cancel()
            ' The base connector is cancelled first, then any request in progress on the client.
            If m_XmlRpc IsNot Nothing Then m_XmlRpc.Cancel()
        End Sub

        ''' <summary>
        ''' Callers pass the action URI already wrapped in double quotes, because SOAP 1.1 sends the
        ''' SOAPAction header value as a quoted string.
        ''' </summary>
        Private Function SOAPActionHeader(ByVal SOAPAction As String) As Dictionary(Of String, String)
            Dim Headers As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Headers.Add("SOAPAction", SOAPAction)
            Return Headers
        End Function

        Private ReadOnly Property StoreURL As String
            Get
                ' Only the host is sent as storeUrl, so the scheme, port and path of the
                ' configured URL are dropped. A URL without a scheme makes the Uri constructor
                ' throw.
                Return (New System.Uri(m_State.Template.Url)).Host
            End Get
        End Property

        ''' <summary>
        ''' Returns true if Response has xml and there are one or more orders.
        ''' </summary>
        Private Function OrdersFound(Response As String) As Boolean

            ' The soap and cart prefixes let the XPath match the namespaced response wrapper. The
            ' unprefixed Error and Order steps only match elements in no namespace.
            Dim xd As XPathDocument = New XPathDocument(New StringReader(Response))
            Dim nav As XPathNavigator = xd.CreateNavigator
            Dim ns As Xml.XmlNamespaceManager = New Xml.XmlNamespaceManager(nav.NameTable)
            ns.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
            ns.AddNamespace("cart", "http://3dcart.com/")

            ' The error Id is converted with 0 as the fallback. A response with no Error element
            ' therefore counts as success.
            Dim ErrorValue As Integer = Common.CInt2(Common.GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:getOrderResponse/cart:getOrderResult/Error/Id", ns), 0)
            Dim ErrorMessage As String = Common.GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:getOrderResponse/cart:getOrderResult/Error/Description", ns)

            ' code 49 means no more orders
            If ErrorValue = 49 Then Return False

            ' Any other non-zero code aborts with the 3dcart code and description in the message.
            ' Pages already written by DownloadOrders stay on disk.
            If ErrorValue <> 0 Then
                Throw New ACCTivateException("3dcart returned error " & ErrorValue & ": " & ErrorMessage)
            End If

            Dim iter As XPathNodeIterator

            ' A response with no error but no Order elements also means there is nothing to save.
            ' In DownloadOrders this ends the paging loop.
            iter = nav.Select("/soap:Envelope/soap:Body/cart:getOrderResponse/cart:getOrderResult/GetOrdersResponse/Order", ns)
            If iter.Count = 0 Then Return False

            Return True

        End Function

        ''' <summary>
        ''' Parses the response in the same way as OrdersFound, but reads the updateOrderShipment
        ''' result. Every non-zero code throws, with no code tolerated.
        ''' </summary>
        Private Sub CheckShipmentResponse(Response As String)
            Dim xd As XPathDocument = New XPathDocument(New StringReader(Response))
            Dim nav As XPathNavigator = xd.CreateNavigator
            Dim ns As Xml.XmlNamespaceManager = New Xml.XmlNamespaceManager(nav.NameTable)
            ns.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
            ns.AddNamespace("cart", "http://3dcart.com/")

            Dim ErrorValue As Integer = Common.CInt2(Common.GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:updateOrderShipmentResponse/cart:updateOrderShipmentResult/Error/Id", ns), 0)
            Dim ErrorMessage As String = Common.GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:updateOrderShipmentResponse/cart:updateOrderShipmentResult/Error/Description", ns)

            If ErrorValue <> 0 Then
                Throw New ACCTivateException("3dcart returned error " & ErrorValue & ": " & ErrorMessage)
            End If
        End Sub

        ''' <summary>
        ''' Parses an updateProductInventory result. Code 46 is let through, so one product that was
        ''' not updated does not stop the rows after it in UploadInventory.
        ''' </summary>
        Private Sub CheckInventoryResponse(Response As String)
            Dim xd As XPathDocument = New XPathDocument(New StringReader(Response))
            Dim nav As XPathNavigator = xd.CreateNavigator
            Dim ns As Xml.XmlNamespaceManager = New Xml.XmlNamespaceManager(nav.NameTable)
            ns.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
            ns.AddNamespace("cart", "http://3dcart.com/")

            Dim ErrorValue As Integer = Common.CInt2(Common.GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:updateProductInventoryResponse/cart:updateProductInventoryResult/Error/Id", ns), 0)
            Dim ErrorMessage As String = Common.GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:updateProductInventoryResponse/cart:updateProductInventoryResult/Error/Description", ns)

            ' 46 product not updated
            If ErrorValue = 46 Then Return

            If ErrorValue <> 0 Then
                Throw New ACCTivateException("3dcart returned error " & ErrorValue & ": " & ErrorMessage)
            End If
        End Sub

        ''' <summary>
        ''' Parses a getCustomer result. Unlike OrdersFound there is no empty-result case, so any
        ''' response without an error code is written out by DownloadCustomer.
        ''' </summary>
        Private Sub CheckCustomerResponse(Response As String)
            Dim xd As XPathDocument = New XPathDocument(New StringReader(Response))
            Dim nav As XPathNavigator = xd.CreateNavigator
            Dim ns As Xml.XmlNamespaceManager = New Xml.XmlNamespaceManager(nav.NameTable)
            ns.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
            ns.AddNamespace("cart", "http://3dcart.com/")

            Dim ErrorValue As Integer = Common.CInt2(Common.GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:getCustomerResponse/cart:getCustomerResult/Error/Id", ns), 0)
            Dim ErrorMessage As String = Common.GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:getCustomerResponse/cart:getCustomerResult/Error/Description", ns)

            If ErrorValue <> 0 Then
                Throw New ACCTivateException("3dcart returned error " & ErrorValue & ": " & ErrorMessage)
            End If
        End Sub

        ''' <summary>
        ''' Requests a single order by invoice number, with batchSize and startNum both 1 and
        ''' startFrom false; DownloadOrders sends true and dates instead. When OrdersFound returns
        ''' False, the method returns without writing a file. An error code other than 49 throws.
        ''' </summary>
        Public Sub DownloadOrder(OrderNumber As String, OutBasename As String) Implements IDownloadOrder.DownloadOrder
            ' HtmlEncode escapes markup characters in the host, key and invoice number so they
            ' stay text inside their elements. Every envelope in this class encodes its values the
            ' same way.
            Dim PostBody As String = _
                "<?xml version=""1.0"" encoding=""utf-8""?>" & _
                "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><getOrder xmlns=""http://3dcart.com/""><storeUrl>" & HtmlEncode(StoreURL) & "</storeUrl><userKey>" & HtmlEncode(m_State.Template.Password) & "</userKey><batchSize>1</batchSize><startNum>1</startNum><startFrom>false</startFrom><invoiceNum>" & HtmlEncode(OrderNumber) & "</invoiceNum><callBackURL></callBackURL></getOrder></soap:Body></soap:Envelope>"

            Dim Response As String = m_XmlRpc.PostRequestReturnString( _
            "https://api.3dcart.com/cart.asmx", _
            PostBody, _
            m_State.TempDirectory, _
            OutBasename, _
            m_State.Template.WriteLog, _
            "text/xml; charset=utf-8", _
            SOAPActionHeader("""http://3dcart.com/getOrder"""), _
            "", _
            "", _
            False, _
            0)

            If Not OrdersFound(Response) Then Return

            ' Reached only when the response holds at least one Order, so the file exists only for
            ' a found order.
            m_State.WriteFile(OutBasename & ".xml", Response)

        End Sub

        ''' <summary>
        ''' Pages through orders 100 at a time until OrdersFound reports no more. For example, 250
        ''' matching orders give files -partial-1 through -partial-3. A fourth request then returns
        ''' code 49 or no Order and ends the loop. There is no page limit, so the loop runs until
        ''' 3dcart reports an empty page or an error.
        ''' </summary>
        Public Sub DownloadOrders(StartOrderDate As Date?, EndOrderDate As Date?, OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
            Dim PageNumber As Integer = 1

            Do

                ' startNum is 1-based, so page 1 starts at 1 and page 3 at (3 - 1) * 100 + 1 =
                ' 201. A missing date is sent as an empty element. Dates are formatted with the
                ' invariant culture, so the separator is always "/", e.g. 03/15/2024.
                Dim PostBody As String = _
                "<?xml version=""1.0"" encoding=""utf-8""?>" & _
                "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><getOrder xmlns=""http://3dcart.com/""><storeUrl>" & HtmlEncode(StoreURL) & "</storeUrl><userKey>" & HtmlEncode(m_State.Template.Password) & "</userKey><batchSize>" & 100 & "</batchSize><startNum>" & (PageNumber - 1) * 100 + 1 & "</startNum><startFrom>true</startFrom><dateFrom>" & If(StartOrderDate.HasValue, StartOrderDate.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), "") & "</dateFrom><dateTo>" & If(EndOrderDate.HasValue, EndOrderDate.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), "") & "</dateTo><callBackURL></callBackURL></getOrder></soap:Body></soap:Envelope>"

                ' The page number is part of the basename handed to the request, so each page's
                ' request is identified separately.
                Dim Response As String = m_XmlRpc.PostRequestReturnString( _
                "https://api.3dcart.com/cart.asmx", _
                PostBody, _
                m_State.TempDirectory, _
                OutBasename & "-partial-" & PageNumber, _
                m_State.Template.WriteLog, _
                "text/xml; charset=utf-8", _
                SOAPActionHeader("""http://3dcart.com/getOrder"""), _
                "", _
                "", _
                False, _
                0)

                If Not OrdersFound(Response) Then Return

                ' Written before PageNumber advances, so a file's suffix always matches the
                ' startNum it was fetched with.
                m_State.WriteFile(OutBasename & "-partial-" & PageNumber & ".xml", Response)

                PageNumber += 1

            Loop
        End Sub


        ''' <summary>
        ''' Looks up one customer through a customersFilter of the form CustomerID=value, requesting
        ''' only the first match. CheckCustomerResponse throws before anything is written if 3dcart
        ''' reports an error.
        ''' </summary>
        Public Sub DownloadCustomer(CustomerID As String, OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
            Dim PostBody As String = _
                "<?xml version=""1.0"" encoding=""utf-8""?>" & _
                "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><getCustomer xmlns=""http://3dcart.com/""><storeUrl>" & HtmlEncode(StoreURL) & "</storeUrl><userKey>" & HtmlEncode(m_State.Template.Password) & "</userKey><batchSize>1</batchSize><startNum>1</startNum><customersFilter>CustomerID=" & HtmlEncode(CustomerID) & "</customersFilter><callBackURL></callBackURL></getCustomer></soap:Body></soap:Envelope>"

            Dim Response As String = m_XmlRpc.PostRequestReturnString( _
            "https://api.3dcart.com/cart.asmx", _
            PostBody, _
            m_State.TempDirectory, _
            OutBasename, _
            m_State.Template.WriteLog, _
            "text/xml; charset=utf-8", _
            SOAPActionHeader("""http://3dcart.com/getCustomer"""), _
            "", _
            "", _
            False, _
            0)

            CheckCustomerResponse(Response)

            m_State.WriteFile(OutBasename & ".xml", Response)

        End Sub

        ''' <summary>
        ''' Sends one updateProductInventory request per row, in table order, with SKU as productId.
        ''' Quantity is floored, so 7.9 is sent as 7 and -0.5 as -1. A DBNull SKU makes CStr throw.
        ''' An error other than code 46 stops the loop after earlier rows were already sent.
        ''' </summary>
        Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
            Dim PageNumber As Integer = 1

            For Each dr As DataRow In ProductAvailability.Rows

                Dim PostBody As String = _
                "<?xml version=""1.0"" encoding=""utf-8""?>" & _
                "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><updateProductInventory xmlns=""http://3dcart.com/""><storeUrl>" & HtmlEncode(StoreURL) & "</storeUrl><userKey>" & HtmlEncode(m_State.Template.Password) & "</userKey><productId>" & HtmlEncode(CStr(dr("SKU"))) & "</productId><quantity>" & Math.Floor(dr("Quantity")) & "</quantity><replaceStock>true</replaceStock><callBackURL></callBackURL></updateProductInventory></soap:Body></soap:Envelope>"

                ' Each row's request gets its own basename, export_inventory_1, export_inventory_2
                ' and so on, counted by PageNumber.
                Dim Response As String = m_XmlRpc.PostRequestReturnString( _
                "https://api.3dcart.com/cart.asmx", _
                PostBody, _
                m_State.TempDirectory, _
                "export_inventory" & "_" & PageNumber, _
                m_State.Template.WriteLog, _
                "text/xml; charset=utf-8", _
                SOAPActionHeader("""http://3dcart.com/updateProductInventory"""), _
                "", _
                "", _
                False, _
                0)

                CheckInventoryResponse(Response)

                ' PageNumber counts rows here, not pages of results.
                PageNumber += 1
            Next
        End Sub

        ''' <summary>
        ''' Posts one updateOrderShipment per row of TrackingNumbers.Orders, keyed by
        ''' WebOrderNumber, with shipmentID left empty. Rows are sent in table order. The first
        ''' error code throws, so later rows are not sent, while earlier shipments stay applied in
        ''' the store.
        ''' </summary>
        Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
            Dim PageNumber As Integer = 1

            For Each dr As DataRow In TrackingNumbers.Orders.Rows

                ' Appending "" turns a DBNull tracking number into an empty string. A null
                ' ShipmentDate sends an empty element, and the date is formatted with the
                ' invariant culture as in the order query.
                Dim PostBody As String = _
                "<?xml version=""1.0"" encoding=""utf-8""?>" & _
                "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><updateOrderShipment xmlns=""http://3dcart.com/""><storeUrl>" & HtmlEncode(StoreURL) & "</storeUrl><userKey>" & HtmlEncode(m_State.Template.Password) & "</userKey><invoiceNum>" & HtmlEncode(dr("WebOrderNumber")) & "</invoiceNum><shipmentID></shipmentID><tracking>" & HtmlEncode(dr("TrackingNumber") & "") & "</tracking><shipmentDate>" & If(Not IsDBNull(dr("ShipmentDate")), HtmlEncode(CDate(dr("ShipmentDate")).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)), "") & "</shipmentDate><callBackURL></callBackURL></updateOrderShipment></soap:Body></soap:Envelope>"

                ' As in UploadInventory, the row counter forms the basename, giving
                ' export_shipment_1 for the first row.
                Dim Response As String = m_XmlRpc.PostRequestReturnString( _
                "https://api.3dcart.com/cart.asmx", _
                PostBody, _
                m_State.TempDirectory, _
                "export_shipment" & "_" & PageNumber, _
                m_State.Template.WriteLog, _
                "text/xml; charset=utf-8", _
                SOAPActionHeader("""http://3dcart.com/updateOrderShipment"""), _
                "", _
                "", _
                False, _
                0)

                ' Called before PageNumber advances; a throw here leaves the remaining rows
                ' unsent.
                CheckShipmentResponse(Response)

                PageNumber += 1
            Next
        End Sub

    End Class
End Namespace
