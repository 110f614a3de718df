#Region "Option Statements"

Option Explicit On
Option Infer Off
Option Strict Off

#End Region

#Region "Imports Statements"

Imports System.Xml
Imports System.Xml.XPath
Imports System.Web

#End Region

Namespace ACCTivateApp.ACCTivate.DataExchange

  ''' <summary>
  ''' This connector talks to the 3dcart SOAP service, with one POST per call. Downloads are saved
  ''' through m_State.WriteFile. Uploads send one request per row, and the first unexpected error
  ''' code throws an ACCTivateException.
  ''' </summary>
  Public Class ThreeDCartConnector
    Inherits ShoppingCartConnector
    Implements IDownloadOrder, IDownloadOrdersByDateRange,
                                   IDownloadCustomer,
                                   IUploadInventory,
                                   IUploadShipments

#Region "Constructors"

    Public Sub New(ByVal State As ConnectorState)
      MyBase.New(State)
      ' Every request in this class goes through this single XmlRpc instance, which is also the
      ' one Cancel acts on.
      m_XmlRpc = New XmlRpc
    End Sub

#End Region

#Region "Member Variables"

    Protected m_XmlRpc As XmlRpc

#End Region

#Region "Properties"

    ' Display name of the web store type that this connector works with
    Public Overrides ReadOnly Property WebStoreType() As String
      Get
        ' This is the display name that identifies this store type.
        Return "3dCart"
      End Get
    End Property

#End Region

#Region "Public Methods"

    Public Overrides Sub Cancel()
      MyBase.Cancel()

      ' m_XmlRpc is set in the constructor. Cancelling it after the base cancel also stops a
      ' request that is still in flight.
      If (m_XmlRpc IsNot Nothing) Then
        m_XmlRpc.Cancel()
      End If

    End Sub

    Private Function SOAPActionHeader(ByVal SOAPAction As String) As Dictionary(Of String, String)
      Dim Headers As New Dictionary(Of String, String)
      ' The caller passes the action already wrapped in double quotes, because a SOAP 1.1
      ' SOAPAction header is sent as a quoted string.
      Headers.Add("SOAPAction", SOAPAction)
      Return Headers
    End Function

    ' Gets the host of the "Store URL" field from the web store template
    Private ReadOnly Property StoreURL() As String
      Get
        ' New Uri throws if the template URL is not absolute. Only the host is kept, and the
        ' scheme, port and path are dropped.
        Dim CartURL As New Uri(m_State.Template.Url)
        Return CartURL.Host
      End Get
    End Property

    ' Checks the response string from a Get Orders request to see if it contains any orders
    Private Function OrdersFound(ByVal Response As String) As Boolean
      Dim Doc As New XPathDocument(New System.IO.StringReader(Response))
      Dim nav As XPathNavigator = Doc.CreateNavigator()
      ' The 3dcart API doesn't use info that is standard across web services,
      ' they have to define their own namespaces.
      Dim nsm As New XmlNamespaceManager(nav.NameTable)
      nsm.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
      nsm.AddNamespace("cart", "http://3dcart.com/")

      ' If there was an error,
      Dim ErrorCode As Integer = CInt2(GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:getOrderResponse/cart:getOrderResult/Error/Id", nsm), 0)
      Dim ErrorDescription As String = GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:getOrderResponse/cart:getOrderResult/Error/Description", nsm)
      ' if the error is for this call and it is "no orders found"
      ' (either the last order has already been downloaded or the 
      ' requested order number or date range was invalid) the string
      ' is empty, not containing any XML.  Otherwise, we assume the
      ' string is XML and search it for orders.
      If (ErrorCode = NO_ORDERS_FOUND_ERROR_CODE) Then
        Return False
      ElseIf (ErrorCode <> 0) Then
        Throw New ACCTivateException("3dcart returned error " & ErrorCode & ": " & ErrorDescription)
      Else
        Dim Orders As XPath.XPathNodeIterator = nav.Select("/soap:Envelope/soap:Body/cart:getOrderResponse/cart:getOrderResult/GetOrdersResponse/Order", nsm)
        ' A response with no error and no Order nodes is also treated as empty.
        If (Orders.Count = 0) Then
          Return False
        Else
          Return True
        End If
      End If
    End Function

    Private Sub CheckShipmentResponse(ByVal Response As String)
      Dim Doc As New XPathDocument(New System.IO.StringReader(Response))
      Dim nav As XPathNavigator = Doc.CreateNavigator()
      ' The 3dcart API doesn't use info that is standard across web services,
      ' they have to define their own namespaces.
      Dim nsm As New XmlNamespaceManager(nav.NameTable)
      nsm.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
      nsm.AddNamespace("cart", "http://3dcart.com/")

      ' If there was an error,
      Dim ErrorCode As Integer = CInt2(GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:updateOrderShipmentResponse/cart:updateOrderShipmentResult/Error/Id", nsm), 0)
      Dim ErrorDescription As String = GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:updateOrderShipmentResponse/cart:updateOrderShipmentResult/Error/Description", nsm)
      ' throw it.
      If (ErrorCode <> 0) Then
        Throw New ACCTivateException("3dcart returned error " & ErrorCode & ": " & ErrorDescription)
      End If
    End Sub

    Private Sub CheckInventoryResponse(ByVal Response As String)
      Dim Doc As New XPathDocument(New System.IO.StringReader(Response))
      Dim nav As XPathNavigator = Doc.CreateNavigator()
      ' The 3dcart API doesn't use info that is standard across web services,
      ' they have to define their own namespaces.
      Dim nsm As New XmlNamespaceManager(nav.NameTable)
      nsm.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
      nsm.AddNamespace("cart", "http://3dcart.com/")

      ' If there was an error,
      Dim ErrorCode As Integer = CInt2(GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:updateProductInventoryResponse/cart:updateProductInventoryResult/Error/Id", nsm), 0)
      Dim ErrorDescription As String = GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:updateProductInventoryResponse/cart:updateProductInventoryResult/Error/Description", nsm)
      ' ignore it if no product matched the criteria, otherwise throw it.
      If (ErrorCode = NO_PRODUCTS_MATCHED_CRITERIA_ERROR_CODE) Then
        Return
      ElseIf (ErrorCode <> 0) Then
        Throw New ACCTivateException("3dcart returned error " & ErrorCode & ": " & ErrorDescription)
      End If
    End Sub

    Private Sub CheckCustomerResponse(ByVal Response As String)
      Dim Doc As New XPathDocument(New System.IO.StringReader(Response))
      Dim nav As XPathNavigator = Doc.CreateNavigator()
      ' The 3dcart API doesn't use info that is standard across web services,
      ' they have to define their own namespaces.
      Dim nsm As New XmlNamespaceManager(nav.NameTable)
      nsm.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/")
      nsm.AddNamespace("cart", "http://3dcart.com/")

      ' If there was an error, 
      Dim ErrorCode As Integer = CInt2(GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:getCustomerResponse/cart:getCustomerResult/Error/Id", nsm), 0)
      Dim ErrorDescription As String = GetXPathValue(nav, "/soap:Envelope/soap:Body/cart:getCustomerResponse/cart:getCustomerResult/Error/Description", nsm)
      If (ErrorCode <> 0) Then
        Throw New ACCTivateException("3dcart returned error " & ErrorCode & ": " & ErrorDescription)
      End If
    End Sub

    Public Sub DownloadOrder(ByVal OrderNumber As String,
                             ByVal OutBasename As String) Implements IDownloadOrder.DownloadOrder

      ' Make the SOAP request document
      ' Note: the XML specification specifies that the inner text of a node only
      ' has to escape &, <, and >, but not ", ', or newline.  Since HtmlEncode
      ' escapes those extra three characters (and since it will not escape newlines
      ' with line feeds), we are using HtmlEncode instead of SecurityElement, which
      ' does not take them into account.
      Dim Body As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                           "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">" &
                             "<soap:Body>" &
                               "<getOrder xmlns=""http://3dcart.com/"">" &
                                 "<storeUrl>" & HttpUtility.HtmlEncode(StoreURL) & "</storeUrl>" &
                                 "<userKey>" & HttpUtility.HtmlEncode(m_State.Template.Password) & "</userKey>" &
                                 "<batchSize>1</batchSize>" &
                                 "<startNum>1</startNum>" &
                                 "<startFrom>false</startFrom>" &
                                 "<invoiceNum>" & HttpUtility.HtmlEncode(OrderNumber) & "</invoiceNum>" &
                                 "<callBackURL></callBackURL>" &
                               "</getOrder>" &
                             "</soap:Body>" &
                           "</soap:Envelope>"

      ' Upload the request string to the server and download the response
      Dim Response As String = m_XmlRpc.PostRequestReturnString(My.MySettings.Default.ThreeDCartServiceURL,
                                                                Body,
                                                                m_State.TempDirectory,
                                                                OutBasename,
                                                                m_State.Template.WriteLog,
                                                                "text/xml; charset=utf-8",
                                                                SOAPActionHeader("""http://3dcart.com/getOrder"""),
                                                                "",
                                                                "",
                                                                False,
                                                                0)

      ' If we found some orders in the response, save the response to disk.
      If OrdersFound(Response) Then
        m_State.WriteFile(OutBasename & ".xml", Response)
      End If

    End Sub

    Public Sub DownloadOrders(ByVal StartOrderDate As Nullable(Of Date),
                              ByVal EndOrderDate As Nullable(Of Date),
                              ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
      ' This is the batch size for each request, and it also sets how far startNum advances for
      ' each file.
      Const MAX_ORDERS_TO_DOWNLOAD As Integer = 100
      ' This counter numbers both the request basenames and the saved partial files, and it also
      ' drives startNum.
      Dim FileNumber As Integer = 1
      ' Note: the XML specification specifies that the inner text of a node only
      ' has to escape &, <, and >, but not ", ', or newline.  Since HtmlEncode
      ' escapes those extra three characters (and since it will not escape newlines
      ' with line feeds), we are using HtmlEncode instead of SecurityElement, which
      ' does not take them into account.
      Do
        Dim Body As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                             "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">" &
                               "<soap:Body>" &
                                 "<getOrder xmlns=""http://3dcart.com/"">" &
                                   "<storeUrl>" & HttpUtility.HtmlEncode(StoreURL) & "</storeUrl>" &
                                   "<userKey>" & HttpUtility.HtmlEncode(m_State.Template.Password) & "</userKey>" &
                                   "<batchSize>" & MAX_ORDERS_TO_DOWNLOAD & "</batchSize>" &
                                   "<startNum>" & ((FileNumber - 1) * MAX_ORDERS_TO_DOWNLOAD + 1) & "</startNum>" &
                                   "<startFrom>true</startFrom>" &
                                   "<dateFrom>" & If(StartOrderDate.HasValue, StartOrderDate.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), "") & "</dateFrom>" &
                                   "<dateTo>" & If(EndOrderDate.HasValue, EndOrderDate.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), "") & "</dateTo>" &
                                   "<callBackURL></callBackURL>" &
                                 "</getOrder>" &
                               "</soap:Body>" &
                             "</soap:Envelope>"

        ' Upload the request string to the server and download the response
        Dim Response As String = m_XmlRpc.PostRequestReturnString(My.MySettings.Default.ThreeDCartServiceURL,
                                                                  Body,
                                                                  m_State.TempDirectory,
                                                                  OutBasename & "-partial-" & FileNumber,
                                                                  m_State.Template.WriteLog,
                                                                  "text/xml; charset=utf-8",
                                                                  SOAPActionHeader("""http://3dcart.com/getOrder"""),
                                                                  "",
                                                                  "",
                                                                  False,
                                                                  0)

        ' If we found some orders in the response, save the response to disk.
        If OrdersFound(Response) Then
          ' Partial files are numbered from 1 with no gaps, and each one uses the same basename
          ' that was passed to PostRequestReturnString for that request.
          m_State.WriteFile(OutBasename & "-partial-" & FileNumber & ".xml", Response)
        Else
          ' This is the only normal way out of the loop. A batch shorter than 100 still leads to
          ' one more request, which ends here with error 49 or with no Order nodes. Any other
          ' error code throws out of the loop, and the files already written stay on disk.
          Return
        End If
        FileNumber += 1
      Loop

    End Sub

    Public Sub DownloadCustomer(ByVal CustomerID As String,
                                ByVal OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
      ' Make the SOAP request document
      ' Note: the XML specification specifies that the inner text of a node only
      ' has to escape &, <, and >, but not ", ', or newline.  Since HtmlEncode
      ' escapes those extra three characters (and since it will not escape newlines
      ' with line feeds), we are using HtmlEncode instead of SecurityElement, which
      ' does not take them into account.
      Dim Body As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                           "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">" &
                             "<soap:Body>" &
                               "<getCustomer xmlns=""http://3dcart.com/"">" &
                                 "<storeUrl>" & HttpUtility.HtmlEncode(StoreURL) & "</storeUrl>" &
                                 "<userKey>" & HttpUtility.HtmlEncode(m_State.Template.Password) & "</userKey>" &
                                 "<batchSize>1</batchSize>" &
                                 "<startNum>1</startNum>" &
                                 "<customersFilter>CustomerID=" & HttpUtility.HtmlEncode(CustomerID) & "</customersFilter>" &
                                 "<callBackURL></callBackURL>" &
                               "</getCustomer>" &
                             "</soap:Body>" &
                           "</soap:Envelope>"

      ' Upload the request string to the server and download the response
      Dim Response As String = m_XmlRpc.PostRequestReturnString(My.MySettings.Default.ThreeDCartServiceURL,
                                                                Body,
                                                                m_State.TempDirectory,
                                                                OutBasename,
                                                                m_State.Template.WriteLog,
                                                                "text/xml; charset=utf-8",
                                                                SOAPActionHeader("""http://3dcart.com/getCustomer"""),
                                                                "",
                                                                "",
                                                                False,
                                                                0)
      ' This check comes before the write, so an error response is never saved as a customer file.
      CheckCustomerResponse(Response)

      ' The file is written even if the response contains no customer, as long as no error code
      ' came back.
      m_State.WriteFile(OutBasename & ".xml", Response)

    End Sub

    Public Sub UploadInventory(ByVal ProductAvailability As System.Data.DataTable) Implements IUploadInventory.UploadInventory
      ' This counter only names the request files export_inventory_1, export_inventory_2 and so
      ' on. It is not sent to the store.
      Dim PartNumber As Integer = 1
      For Each TrackingNumber As DataRow In ProductAvailability.Rows
        ' Note: the XML specification specifies that the inner text of a node only
        ' has to escape &, <, and >, but not ", ', or newline.  Since HtmlEncode
        ' escapes those extra three characters (and since it will not escape newlines
        ' with line feeds), we are using HtmlEncode instead of SecurityElement, which
        ' does not take them into account.
        Dim Body As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                             "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">" &
                               "<soap:Body>" &
                                 "<updateProductInventory xmlns=""http://3dcart.com/"">" &
                                 "<storeUrl>" & HttpUtility.HtmlEncode(StoreURL) & "</storeUrl>" &
                                 "<userKey>" & HttpUtility.HtmlEncode(m_State.Template.Password) & "</userKey>" &
                                   "<productId>" & HttpUtility.HtmlEncode(CStr(TrackingNumber.Item("SKU"))) & "</productId>" &
                                   "<quantity>" & CStr(Math.Floor(TrackingNumber.Item("Quantity"))) & "</quantity>" &
                                   "<replaceStock>true</replaceStock>" &
                                   "<callBackURL></callBackURL>" &
                                 "</updateProductInventory>" &
                               "</soap:Body>" &
                             "</soap:Envelope>"

        ' Upload the request string to the server and download the response
        Dim Response As String = m_XmlRpc.PostRequestReturnString(My.MySettings.Default.ThreeDCartServiceURL,
                                                                  Body,
                                                                  m_State.TempDirectory,
                                                                  "export_inventory_" & PartNumber,
                                                                  m_State.Template.WriteLog,
                                                                  "text/xml; charset=utf-8",
                                                                  SOAPActionHeader("""http://3dcart.com/updateProductInventory"""),
                                                                  "",
                                                                  "",
                                                                  False,
                                                                  0)

        ' Throw an error if something was wrong with the file we uploaded to 3dcart
        CheckInventoryResponse(Response)

        ' Any other error code thrown above stops the loop. Rows before it have already been
        ' applied in the store, and later rows are never sent.
        PartNumber += 1
      Next

    End Sub

    Public Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
      ' This counter only names the request files export_shipment_1, export_shipment_2 and so on.
      Dim PartNumber As Integer = 1
      For Each TrackingNumber As DataRow In TrackingNumbers.Orders.Rows
        ' Note: the XML specification specifies that the inner text of a node only
        ' has to escape &, <, and >, but not ", ', or newline.  Since HtmlEncode
        ' escapes those extra three characters (and since it will not escape newlines
        ' with line feeds), we are using HtmlEncode instead of SecurityElement, which
        ' does not take them into account.
        Dim Body As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
                             "<soap:Envelope xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"">" &
                               "<soap:Body>" &
                                 "<updateOrderShipment xmlns=""http://3dcart.com/"">" &
                                 "<storeUrl>" & HttpUtility.HtmlEncode(StoreURL) & "</storeUrl>" &
                                 "<userKey>" & HttpUtility.HtmlEncode(m_State.Template.Password) & "</userKey>" &
                                   "<invoiceNum>" & HttpUtility.HtmlEncode(TrackingNumber.Item("WebOrderNumber")) & "</invoiceNum>" &
                                   "<shipmentID></shipmentID>" &
                                   "<tracking>" & HttpUtility.HtmlEncode(TrackingNumber.Item("TrackingNumber") & "") & "</tracking>" &
                                   "<shipmentDate>" & If(Not IsDBNull(TrackingNumber.Item("ShipmentDate")), HttpUtility.HtmlEncode(CDate(TrackingNumber.Item("ShipmentDate")).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture)), "") & "</shipmentDate>" &
                                   "<callBackURL></callBackURL>" &
                                 "</updateOrderShipment>" &
                               "</soap:Body>" &
                             "</soap:Envelope>"

        ' Upload the request string to the server and download the response
        Dim Response As String = m_XmlRpc.PostRequestReturnString(My.MySettings.Default.ThreeDCartServiceURL,
                                                                  Body,
                                                                  m_State.TempDirectory,
                                                                  "export_shipment_" & PartNumber,
                                                                  m_State.Template.WriteLog,
                                                                  "text/xml; charset=utf-8",
                                                                  SOAPActionHeader("""http://3dcart.com/updateOrderShipment"""),
                                                                  "",
                                                                  "",
                                                                  False,
                                                                  0)

        ' Throw an error if something was wrong with the file we uploaded to 3dcart
        CheckShipmentResponse(Response)

        ' A nonzero error in CheckShipmentResponse stops the loop. Earlier shipments stay updated
        ' in the store, and the rest are not sent.
        PartNumber += 1
      Next
    End Sub

#End Region

#Region "Private Constants"
    ''' <summary>
    ''' getOrder returns this code when no order matches, and it is read as an empty result rather
    ''' than a failure.
    ''' </summary>
    Private Const NO_ORDERS_FOUND_ERROR_CODE As Integer = 49
    ''' <summary>
    ''' updateProductInventory returns this code when no product matches the SKU, and the row is
    ''' skipped.
    ''' </summary>
    Private Const NO_PRODUCTS_MATCHED_CRITERIA_ERROR_CODE As Integer = 46
#End Region

  End Class

End Namespace
