' Connects the application to a 3dcart store through its SOAP web service, which is always reached
' at one fixed endpoint. Each request envelope is built by string concatenation, with the store
' host and the template password as credentials, and is posted through the shared XmlRpc helper.
' The Error/Id in the returned envelope is then checked before anything is saved or the next
' request is sent. Downloads save the raw SOAP response as XML files through the connector state,
' while uploads send one request per table row and stop with an exception at the first error that
' is not ignored.
Option Explicit On

Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate.DataExchange

Public Class ThreeDCartConnector

  Inherits ShoppingCartConnector
  Implements IDownloadOrder
  Implements IDownloadOrdersByDateRange
  Implements IDownloadCustomer
  Implements IUploadInventory
  Implements IUploadShipments

  ''' <summary>
  ''' Supplies the template URL, password, logging flag and temp directory, and writes the output
  ''' files; it is set only by the constructor.
  ''' </summary>
  Protected m_State As ConnectorState
  ''' <summary>
  ''' One helper serves every request of this connector, which lets Cancel stop whichever post is
  ''' running.
  ''' </summary>
  Protected m_XmlRpc As New XmlRpc

  Public Sub New(ByVal State As ConnectorState)

    m_State = State

  End Sub

  Public Overrides ReadOnly Property WebStoreType As String
    Get
      Return "3dCart"
    End Get
  End Property

  ''' <summary>
  ''' Cancels the base connector first, then the request helper, so a pending post can be abandoned.
  ''' </summary>
  Public Overrides Sub Cancel()
    MyBase.Cancel()
    If (m_XmlRpc IsNot Nothing) Then
      m_XmlRpc.Cancel()
    End If
  End Sub

  ''' <summary>
  ''' Callers pass the action already wrapped in double quotes, because a SOAP 1.1 SOAPAction header
  ''' carries a quoted URI.
  ''' </summary>
  Private Function SOAPActionHeader(ByVal SOAPAction As String) As Dictionary(Of String, String)
    Dim Headers As New Dictionary(Of String, String)
    Headers.Add("SOAPAction", SOAPAction)
    Return Headers
  End Function

  ''' <summary>
  ''' Only the host part of the template URL is sent as storeUrl, so the scheme, port and path are
  ''' dropped; a relative or malformed URL makes the Uri constructor throw.
  ''' </summary>
  Private ReadOnly Property StoreURL As String
    Get
      Return (New System.Uri(m_State.Template.Url)).Host
    End Get
  End Property

  ''' <summary>
  ''' Acts both as the existence check for DownloadOrder and as the loop terminator for
  ''' DownloadOrders: it returns False for code 49 or when there are no Order elements, and it
  ''' throws on any other nonzero code.
  ''' </summary>
  Private Function OrdersFound(ByVal Response As String) As Boolean

    Dim Doc As New XPathDocument(New IO.StringReader(Response))
    Dim NavRoot As XPathNavigator = Doc.CreateNavigator()
    Dim NSM As New XmlNamespaceManager(NavRoot.NameTable)
    NSM.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
    NSM.AddNamespace("cart", "http://3dcart.com/")
    Dim Code As Integer = CInt2(GetXPathValue(NavRoot, "/soap:Envelope/soap:Body/cart:getOrderResponse/cart:getOrderResult/Error/Id", NSM), 0)
    Dim Description As String = GetXPathValue(NavRoot, "/soap:Envelope/soap:Body/cart:getOrderResponse/cart:getOrderResult/Error/Description", NSM)

    If (Code = 49) Then
      Return False      ' no orders found
    ElseIf (Code <> 0) Then
      Throw New ACCTivateException("3dcart returned error " & Code & ": " & Description)
    End If

    ' Error, GetOrdersResponse and Order carry no prefix in the path, so they only match elements
    ' in no namespace inside the cart-qualified result.
    Dim OrderNodes As XPathNodeIterator = NavRoot.Select("/soap:Envelope/soap:Body/cart:getOrderResponse/cart:getOrderResult/GetOrdersResponse/Order", NSM)
    If (OrderNodes.Count = 0) Then
      Return False
    Else
      Return True
    End If

  End Function

  ''' <summary>
  ''' Any nonzero code throws, so a rejected shipment stops UploadShipments at that row.
  ''' </summary>
  Private Sub CheckShipmentResponse(ByVal Response As String)

    Dim Doc As New XPathDocument(New IO.StringReader(Response))
    Dim NavRoot As XPathNavigator = Doc.CreateNavigator()
    Dim NSM As New XmlNamespaceManager(NavRoot.NameTable)
    NSM.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
    NSM.AddNamespace("cart", "http://3dcart.com/")
    Dim Code As Integer = CInt2(GetXPathValue(NavRoot, "/soap:Envelope/soap:Body/cart:updateOrderShipmentResponse/cart:updateOrderShipmentResult/Error/Id", NSM), 0)
    Dim Description As String = GetXPathValue(NavRoot, "/soap:Envelope/soap:Body/cart:updateOrderShipmentResponse/cart:updateOrderShipmentResult/Error/Description", NSM)
    If (Code <> 0) Then
      Throw New ACCTivateException("3dcart returned error " & Code & ": " & Description)
    End If

  End Sub

  ''' <summary>
  ''' Code 46 is skipped so that one product unknown to the store does not abort the remaining rows
  ''' of UploadInventory.
  ''' </summary>
  Private Sub CheckInventoryResponse(ByVal Response As String)

    Dim Doc As New XPathDocument(New IO.StringReader(Response))
    Dim NavRoot As XPathNavigator = Doc.CreateNavigator()
    Dim NSM As New XmlNamespaceManager(NavRoot.NameTable)
    NSM.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
    NSM.AddNamespace("cart", "http://3dcart.com/")
    Dim Code As Integer = CInt2(GetXPathValue(NavRoot, "/soap:Envelope/soap:Body/cart:updateProductInventoryResponse/cart:updateProductInventoryResult/Error/Id", NSM), 0)
    Dim Description As String = GetXPathValue(NavRoot, "/soap:Envelope/soap:Body/cart:updateProductInventoryResponse/cart:updateProductInventoryResult/Error/Description", NSM)

    If (Code = 46) Then
      ' sku not found, ignore
    ElseIf (Code <> 0) Then
      Throw New ACCTivateException("3dcart returned error " & Code & ": " & Description)
    End If

  End Sub

  ''' <summary>
  ''' Unlike order lookups, this has no "not found" code, so every nonzero code throws, including a
  ''' missing customer.
  ''' </summary>
  Private Sub CheckCustomerResponse(ByVal Response As String)

    Dim Doc As New XPathDocument(New IO.StringReader(Response))
    Dim NavRoot As XPathNavigator = Doc.CreateNavigator()
    Dim NSM As New XmlNamespaceManager(NavRoot.NameTable)
    NSM.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
    NSM.AddNamespace("cart", "http://3dcart.com/")
    Dim Code As Integer = CInt2(GetXPathValue(NavRoot, "/soap:Envelope/soap:Body/cart:getCustomerResponse/cart:getCustomerResult/Error/Id", NSM), 0)
    Dim Description As String = GetXPathValue(NavRoot, "/soap:Envelope/soap:Body/cart:getCustomerResponse/cart:getCustomerResult/Error/Description", NSM)

    If (Code <> 0) Then
      Throw New ACCTivateException("3dcart returned error " & Code & ": " & Description)
    End If

  End Sub

  ''' <summary>
  ''' Asks for a single order by invoice number with batchSize 1 and startFrom false. If nothing is
  ''' found it returns quietly without writing a file, so callers must not assume OutBasename.xml
  ''' exists.
  ''' </summary>
  Public Sub DownloadOrder(ByVal OrderNumber As String, ByVal OutBasename As String) Implements IDownloadOrder.DownloadOrder

    ' HtmlEncode escapes characters such as & and < so the values stay valid XML text inside the
    ' envelope.
    Dim Request As String = "<?xml version=""1.0"" encoding=""utf-8""?>" _
      & "<soap:Envelope xmlns:xsi=""http://www.w3.o" _
      & "rg/2001/XMLSchema-instance"" xmlns:xsd=" _
      & """http://www.w3.org/2001/XMLSchema"" xml" _
      & "ns:soap=""http://schemas.xmlsoap.org/soap/e" _
      & "nvelope/""><soap:Body><getOrder xmlns=""ht" _
      & "tp://3dcart.com/""><storeUrl>" _
      & HttpUtility.HtmlEncode(StoreURL) _
      & "</storeUrl><userKey>" _
      & HttpUtility.HtmlEncode(m_State.Template.Password) _
      & "</userKey><batchSize>1</batchSize><startNum>" _
      & "1</startNum><startFrom>false</startFrom>" _
      & "<invoiceNum>" _
      & HttpUtility.HtmlEncode(OrderNumber) _
      & "</invoiceNum><callBackURL></callBackURL></getOrder></soap:Body></soap:Envelope>"

    Dim Response As String = m_XmlRpc.PostRequestReturnString("https://api.3dcart.com/cart.asmx", Request, m_State.TempDirectory, OutBasename, m_State.Template.WriteLog, "text/xml; charset=utf-8", SOAPActionHeader("""http://3dcart.com/getOrder"""), "", "", False)

    ' The response still passes through the helper with OutBasename, but no output file is saved
    ' when no order came back.
    If (Not OrdersFound(Response)) Then Return

    m_State.WriteFile(OutBasename & ".xml", Response)

  End Sub

  ''' <summary>
  ''' Pages through orders in the date range, 100 per request, and writes each non-empty page as its
  ''' own file.
  ''' </summary>
  Public Sub DownloadOrders(ByVal StartOrderDate As Date?, ByVal EndOrderDate As Date?, ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders

    ' StartNum counts pages, not records. The startNum sent is (StartNum - 1) * 100 + 1, so page 1
    ' starts at 1, page 2 at 101 and page 3 at 201.
    Dim StartNum As Integer = 1
    Const BatchSize As Integer = 100
    Do
      ' A missing date sends an empty dateFrom or dateTo element. Dates use MM/dd/yyyy with the
      ' invariant culture, so the machine's regional settings never change the order of month and
      ' day.
      Dim Request As String = "<?xml version=""1.0"" encoding=""utf-8""?>" _
        & "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=" _
        & """http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/e" _
        & "nvelope/""><soap:Body><getOrder xmlns=""http://3dcart.com/""><storeUrl>" _
        & HttpUtility.HtmlEncode(StoreURL) _
        & "</storeUrl><userKey>" _
        & HttpUtility.HtmlEncode(m_State.Template.Password) _
        & "</userKey><batchSize>" & BatchSize & "</batchSize><startNum>" & ((StartNum - 1) * BatchSize + 1) & "</startNum><startFrom>true</startFrom>" _
        & "<dateFrom>" _
        & If(StartOrderDate Is Nothing, "", StartOrderDate.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)) _
        & "</dateFrom>" _
        & "<dateTo>" _
        & If(EndOrderDate Is Nothing, "", EndOrderDate.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)) _
        & "</dateTo>" _
        & "<callBackURL></callBackURL></getOrder></soap:Body></soap:Envelope>"

      Dim Response As String = m_XmlRpc.PostRequestReturnString("https://api.3dcart.com/cart.asmx", Request, m_State.TempDirectory, OutBasename & "-partial-" & StartNum, m_State.Template.WriteLog, "text/xml; charset=utf-8", SOAPActionHeader("""http://3dcart.com/getOrder"""), "", "", False)

      ' The loop has no page limit and ends only on an empty page or code 49, or on an exception.
      ' Pages written before an error stay on disk.
      If (Not OrdersFound(Response)) Then Exit Do

      ' Files are named OutBasename-partial-1.xml, -partial-2.xml and so on, matching the basename
      ' given to the helper for that page.
      m_State.WriteFile(OutBasename & "-partial-" & StartNum & ".xml", Response)
      StartNum += 1

    Loop

  End Sub

  ''' <summary>
  ''' Filters by CustomerID through the customersFilter text. The response is written only after
  ''' CheckCustomerResponse accepts it.
  ''' </summary>
  Public Sub DownloadCustomer(ByVal CustomerID As String, ByVal OutBasename As String) Implements IDownloadCustomer.DownloadCustomer

    Dim Request As String = "<?xml version=""1.0"" encoding=""utf-8""?>" _
      & "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org" _
      & "/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""" _
      & "><soap:Body><getCustomer xmlns=""http://3dcart.com/""><storeUrl>" _
      & HttpUtility.HtmlEncode(StoreURL) _
      & "</storeUrl><userKey>" _
      & HttpUtility.HtmlEncode(m_State.Template.Password) _
      & "</userKey><batchSize>1</batchSize><startNum>1</startNum><customersFilter>CustomerID=" _
      & HttpUtility.HtmlEncode(CustomerID) _
      & "</customersFilter>" _
      & "<callBackURL></callBackURL></getCustomer></soap:Body></soap:Envelope>"

    Dim Response As String = m_XmlRpc.PostRequestReturnString("https://api.3dcart.com/cart.asmx", Request, m_State.TempDirectory, OutBasename, m_State.Template.WriteLog, "text/xml; charset=utf-8", SOAPActionHeader("""http://3dcart.com/getCustomer"""), "", "", False)

    CheckCustomerResponse(Response)

    m_State.WriteFile(OutBasename & ".xml", Response)

  End Sub

  ''' <summary>
  ''' Sends one replace-stock update per row, which needs the SKU and Quantity columns. Rows are
  ''' sent in table order, and updates already sent stay applied if a later row throws.
  ''' </summary>
  Public Sub UploadInventory(ByVal ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory

    ' i numbers the helper basenames export_inventory_1, export_inventory_2 and so on, one for
    ' each row.
    Dim i As Integer = 1
    For Each Row As DataRow In ProductAvailability.Rows

      Dim Request As String = "<?xml version=""1.0"" encoding=""utf-8""?>" _
      & "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=" _
      & """http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><updateProductInventory xmlns=""http://3dcart.com/"">" _
        & "<storeUrl>" & HttpUtility.HtmlEncode(StoreURL) & "</storeUrl>" _
        & "<userKey>" & HttpUtility.HtmlEncode(m_State.Template.Password) & "</userKey>" _
        & "<productId>" & HttpUtility.HtmlEncode(CStr(Row("SKU"))) & "</productId>" _
        & "<quantity>" & Math.Floor(Row("Quantity")) & "</quantity>" _
        & "<replaceStock>true</replaceStock>" _
      & "<callBackURL></callBackURL></updateProductInventory></soap:Body></soap:Envelope>"

      Dim Response As String = m_XmlRpc.PostRequestReturnString("https://api.3dcart.com/cart.asmx", Request, m_State.TempDirectory, "export_inventory_" & i, m_State.Template.WriteLog, "text/xml; charset=utf-8", SOAPActionHeader("""http://3dcart.com/updateProductInventory"""), "", "", False)
      CheckInventoryResponse(Response)

      i += 1
    Next

  End Sub

  ''' <summary>
  ''' Posts one updateOrderShipment call per row of TrackingNumbers.Orders, using the
  ''' WebOrderNumber, TrackingNumber and ShipmentDate columns, and leaves shipmentID empty.
  ''' </summary>
  Public Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments

    ' now build an xml request for each of the tracking numbers
    Dim i As Integer = 1

    For Each Row As DataRow In TrackingNumbers.Orders.Rows

      Dim Request As String = "<?xml version=""1.0"" encoding=""utf-8""?>" _
      & "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=" _
      & """http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><updateOrderShipment xmlns=""http://3dcart.com/""" _
        & "><storeUrl>" & HttpUtility.HtmlEncode(StoreURL) & "</storeUrl>" _
        & "<userKey>" & HttpUtility.HtmlEncode(m_State.Template.Password) & "</userKey>" _
        & "<invoiceNum>" & HttpUtility.HtmlEncode(Row("WebOrderNumber")) & "</invoiceNum>" _
        & "<shipmentID></shipmentID>" _
        & "<tracking>" & HttpUtility.HtmlEncode(Row("TrackingNumber") & "") & "</tracking>" _
        & "<shipmentDate>" _
        & If(IsDBNull(Row("ShipmentDate")), "", HttpUtility.HtmlEncode(CDate(Row("ShipmentDate")).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture))) _
        & "</shipmentDate>" _
      & "<callBackURL></callBackURL></updateOrderShipment></soap:Body></soap:Envelope>"

      Dim Response As String = m_XmlRpc.PostRequestReturnString("https://api.3dcart.com/cart.asmx", Request, m_State.TempDirectory, "export_shipment_" & i, m_State.Template.WriteLog, "text/xml; charset=utf-8", SOAPActionHeader("""http://3dcart.com/updateOrderShipment"""), "", "", False)
      ' The first rejected row throws. Shipments posted for earlier rows are not rolled back, and
      ' the rows after it are never sent.
      CheckShipmentResponse(Response)

      i += 1

    Next

  End Sub

End Class

End Namespace
