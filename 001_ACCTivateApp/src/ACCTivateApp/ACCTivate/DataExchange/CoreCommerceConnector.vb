' Builds XML request documents as strings for a web store's XML interface, posts each one through
' XmlRpc, and throws ACCTivateException carrying the response Message, Status and Code whenever
' /Response/Status is not SUCCESS_CODE. Every request opens with RequestPreamble (credentials,
' store name, key, action) and closes with RequestPostscript. Queries wrap their criteria in a
' SearchCriteria block through the Query helpers, and edits wrap their items in a List with a
' declared length through the Update helpers, so each preamble must be paired with its matching
' postscript. Downloads save the response XML to TempDirectory under the caller's basename, while
' uploads only check the status. Inventory upload first resolves store product ids by SKU in
' batches of 100, then sends levels for the rows that received an id.
Imports System.Collections.Generic
Imports System.Data
Imports System.Text
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate.DataExchange
    Public Class CoreCommerceConnector
        Inherits ShoppingCartConnector
        Implements IDownloadCustomers
        Implements IDownloadOrders
        Implements IDownloadOrdersByDateRange
        Implements IUploadShipments
        Implements IUploadInventory

        Sub New(ByVal State As ConnectorState)
            MyBase.New(State)
            ' Created per connector; Cancel and every request method use this same instance.
            XmlRpc = New XmlRpc
        End Sub

        Public Overrides Sub Cancel()
            ' The flag is set before cancelling the in-flight request so the cancelled state is
            ' already recorded when the request is interrupted.
            m_Cancel = True
            XmlRpc.Cancel()
        End Sub

        ''' <summary>
        ''' A zero Skip or Limit writes an empty element instead of "0": Limit=5 gives
        ''' &lt;Limit&gt;5&lt;/Limit&gt;, Limit=0 gives &lt;Limit&gt;&lt;/Limit&gt;. SearchCriteria
        ''' is left open and must be closed by QueryRequestPostscript or by equivalent inline text.
        ''' </summary>
        Private Sub QueryRequestPreamble(ByVal Action As String, ByVal Request As StringBuilder, _
         Optional ByVal Skip As Integer = 0, Optional ByVal Limit As Integer = 0)
            RequestPreamble(Action, Request)
            Request.Append("<Limit>")
            Request.Append(If(Limit = 0, "", CStr(Limit)))
            Request.Append("</Limit><Skip>")
            Request.Append(If(Skip = 0, "", CStr(Skip)))
            Request.Append("</Skip><SearchCriteria type=""Exact"">")
        End Sub

        Private Sub QueryRequestPostscript(ByVal Request As StringBuilder)
            Request.Append("</SearchCriteria>")
            RequestPostscript(Request)
        End Sub

        ''' <summary>
        ''' Username, password, store name, key and action all pass through EscapeHTML before being
        ''' placed between tags; Request and Authentication are left open for the caller to fill and
        ''' close.
        ''' </summary>
        Private Sub RequestPreamble(ByVal Action As String, ByVal Request As StringBuilder)
            Request.Append("<?xml version=""1.0"" encoding=""utf-8""?>" & _
                "<Request version=""1.0""><Authentication><Username>")
            Request.Append(EscapeHTML(Template.Username))
            Request.Append("</Username><Password>")
            Request.Append(EscapeHTML(Template.Password))
            Request.Append("</Password><StoreName>")
            Request.Append(EscapeHTML(Template.GetOption("Source", "StoreName")))
            Request.Append("</StoreName><XmlKey>")
            Request.Append(EscapeHTML(Template.GetOption("Source", "XmlKey")))
            Request.Append("</XmlKey></Authentication><Action>" & EscapeHTML(Action) & "</Action>")
        End Sub

        Private Sub RequestPostscript(ByVal Request As StringBuilder)
            Request.Append("</Request>")
        End Sub

        ''' <summary>
        ''' Length becomes the List length attribute, so callers pass the number of items they will
        ''' append between this call and UpdateRequestPostscript.
        ''' </summary>
        Private Sub UpdateRequestPreamble(ByVal Action As String, ByVal Length As Integer, ByVal Request As StringBuilder)
            RequestPreamble(Action, Request)
            Request.Append("<List length=""")
            Request.Append(CStr(Length))
            Request.Append(""">")
        End Sub

        Private Sub UpdateRequestPostscript(ByVal Request As StringBuilder)
            Request.Append("</List>")
            RequestPostscript(Request)
        End Sub

        Public Sub DownloadCustomers(ByVal CustomerIDs As List(Of String), ByVal OutBasename As String) Implements IDownloadCustomers.DownloadCustomers
            Dim Request As New StringBuilder
            ' Limit is the number of requested ids; an empty list gives an empty Limit element and
            ' an empty Ids element.
            QueryRequestPreamble("ACTION_TYPE_CUSTOMER_LIST", Request, 0, CustomerIDs.Count)
            Request.Append("<Ids>")
            For Each CustomerID As String In CustomerIDs
                Request.Append("<Id>")
                Request.Append(EscapeHTML(CustomerID))
                Request.Append("</Id>")
            Next
            Request.Append("</Ids>")
            QueryRequestPostscript(Request)
            Dim Doc As XPathNavigator = _
                XmlRpc.PostRequestReturnXml(Template.Url, Request.ToString, _
                TempDirectory, OutBasename, Template.WriteLog)
            ' The response is only written to disk after the status check passes.
            If GetXPathValue(Doc, "/Response/Status") <> "SUCCESS_CODE" Then Throw New ACCTivateException _
                ("Web store returned error while downloading customers.  " & _
                "Message: '" & GetXPathValue(Doc, "/Response/Message") & _
                "', Status: '" & GetXPathValue(Doc, "/Response/Status") & _
                "', Code: '" & GetXPathValue(Doc, "/Response/Code") & "'")
            WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", Doc.InnerXml)
        End Sub

        Public Sub DownloadOrders(ByVal OrderNumbers As List(Of String), ByVal OutBasename As String) Implements IDownloadOrders.DownloadOrders
            Dim Request As New StringBuilder
            ' No Skip or Limit is passed, so both elements are sent empty.
            QueryRequestPreamble("ACTION_TYPE_ORDER_LIST", Request)
            Request.Append("<OrderNumbers>")
            For Each OrderNumber As String In OrderNumbers
                Request.Append("<OrderNumber>")
                Request.Append(EscapeHTML(OrderNumber))
                Request.Append("</OrderNumber>")
            Next
            Request.Append("</OrderNumbers>")
            QueryRequestPostscript(Request)
            Dim Doc As XPathNavigator = XmlRpc.PostRequestReturnXml(Template.Url, _
             Request.ToString, TempDirectory, OutBasename, Template.WriteLog)
            If GetXPathValue(Doc, "/Response/Status") <> "SUCCESS_CODE" Then Throw New ACCTivateException _
                ("Web store returned error while downloading orders.  " & _
                "Message: '" & GetXPathValue(Doc, "/Response/Message") & _
                "', Status: '" & GetXPathValue(Doc, "/Response/Status") & _
                "', Code: '" & GetXPathValue(Doc, "/Response/Code") & "'")
            WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", Doc.InnerXml)
        End Sub

        ''' <summary>
        ''' Same flow as the list overload, but the criteria are a single From/To range built from
        ''' the two nullable dates through FormatDate.
        ''' </summary>
        Public Sub DownloadOrders(ByVal StartOrderDate As Date?, ByVal EndOrderDate As Date?, ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
            Dim Request As New StringBuilder
            QueryRequestPreamble("ACTION_TYPE_ORDER_LIST", Request)
            Request.Append("<DateRanges><DateRange><From>")
            Request.Append(EscapeHTML(FormatDate(StartOrderDate)))
            Request.Append("</From><To>")
            Request.Append(EscapeHTML(FormatDate(EndOrderDate)))
            Request.Append("</To></DateRange></DateRanges>")
            QueryRequestPostscript(Request)
            Dim Doc As XPathNavigator = XmlRpc.PostRequestReturnXml(Template.Url, _
             Request.ToString, TempDirectory, OutBasename, Template.WriteLog)
            If GetXPathValue(Doc, "/Response/Status") <> "SUCCESS_CODE" Then Throw New ACCTivateException _
                ("Web store returned error while downloading orders.  " & _
                "Message: '" & GetXPathValue(Doc, "/Response/Message") & _
                "', Status: '" & GetXPathValue(Doc, "/Response/Status") & _
                "', Code: '" & GetXPathValue(Doc, "/Response/Code") & "'")
            WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", Doc.InnerXml)
        End Sub

        Public Overrides ReadOnly Property WebStoreType() As String
            Get
                Return "CoreCommerce"
            End Get
        End Property

        Public Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
            Dim Request As New StringBuilder
            ' Sorted on WebOrderNumber so FindRows can fetch each order's packages by key.
            Dim PackagesByOrder As New DataView(TrackingNumbers.Packages, "", _
             "WebOrderNumber", DataViewRowState.CurrentRows)
            UpdateRequestPreamble("ACTION_TYPE_ORDER_EDIT", TrackingNumbers.Orders.Rows.Count, _
             Request)
            For Each Order As DataRow In TrackingNumbers.Orders.Rows
                ' An order with no packages gets an empty array, which is sent as TrackingElements
                ' length="0" with no children.
                Dim OrderPackages() As DataRowView = PackagesByOrder.FindRows(Order("WebOrderNumber"))
                Request.Append("<Order id=""")
                Request.Append(EscapeHTML(Order("WebOrderNumber")))
                Request.Append(""">")
                ' Completed true sends ORDER_STATUS_SHIPPED; anything else sends
                ' ORDER_STATUS_PARTIALLY_SHIPPED.
                Request.Append("<Status>" & _
                 If(Order("Completed"), "ORDER_STATUS_SHIPPED", "ORDER_STATUS_PARTIALLY_SHIPPED") & _
                 "</Status>")
                ' A null ShipmentDate omits the ShippingDate element entirely.
                If Not IsDBNull(Order("ShipmentDate")) Then
                    Request.Append("<ShippingDate>")
                    Request.Append("<UnixTimeStamp>")
                    ' Formatted as a Unix timestamp with the invariant culture, so the output does
                    ' not depend on the machine's regional settings.
                    Request.Append(Common.FormatDate(CDate(Order("ShipmentDate")), "unix", Globalization.CultureInfo.InvariantCulture))
                    Request.Append("</UnixTimeStamp>")
                    Request.Append("</ShippingDate>")
                End If
                ' The length attribute equals the number of TrackingElement children appended
                ' below.
                Request.Append("<TrackingElements length=""" & OrderPackages.Length & """>")
                For Each Package As DataRowView In OrderPackages
                    Request.Append("<TrackingElement>")
                    Request.Append("<Number>")
                    Request.Append(EscapeHTML(Package("TrackingNumber")))
                    Request.Append("</Number>")
                    Request.Append("<Service>")
                    Request.Append(EscapeHTML(Package("Carrier")))
                    Request.Append("</Service>")
                    Request.Append("<Method>")
                    Request.Append(EscapeHTML(Package("CarrierService")))
                    Request.Append("</Method>")
                    Request.Append("</TrackingElement>")
                Next
                Request.Append("</TrackingElements>")
                Request.Append("</Order>")
            Next
            UpdateRequestPostscript(Request)
            Dim Doc As XPathNavigator = _
                XmlRpc.PostRequestReturnXml(Template.Url, Request.ToString, _
                TempDirectory, "shipments", Template.WriteLog)
            If GetXPathValue(Doc, "/Response/Status") <> "SUCCESS_CODE" Then Throw New ACCTivateException _
                ("Web store returned error while uploading shipments.  " & _
                "Message: '" & GetXPathValue(Doc, "/Response/Message") & _
                "', Status: '" & GetXPathValue(Doc, "/Response/Status") & _
                "', Code: '" & GetXPathValue(Doc, "/Response/Code") & "'")
        End Sub

        Private Sub CollectProductIDs(ByVal SKUs As List(Of String), ByVal AvailabilityBySKU As DataView, ByVal I As Integer)
            If SKUs Is Nothing OrElse SKUs.Count = 0 Then Return
            Dim Request As New StringBuilder
            QueryRequestPreamble("ACTION_TYPE_PRODUCT_LIST", Request)
            Request.Append("<Skus>")
            For Each SKU As String In SKUs
                Request.Append("<Sku>")
                Request.Append(EscapeHTML(SKU))
                Request.Append("</Sku>")
            Next
            Request.Append("</Skus>")
            ' Closed inline instead of through QueryRequestPostscript because IgnoreImageData has
            ' to sit between SearchCriteria and the closing Request tag.
            Request.Append("</SearchCriteria>")
            Request.Append("<IgnoreImageData />")
            Request.Append("</Request>")
            Dim Doc As XPathNavigator = XmlRpc.PostRequestReturnXml(Template.Url, _
             Request.ToString, TempDirectory, "product_list_" & I, Template.WriteLog)
            If GetXPathValue(Doc, "/Response/Status") <> "SUCCESS_CODE" Then Throw New ACCTivateException _
                ("Web store returned error while downloading product list.  " & _
                "Message: '" & GetXPathValue(Doc, "/Response/Message") & _
                "', Status: '" & GetXPathValue(Doc, "/Response/Status") & _
                "', Code: '" & GetXPathValue(Doc, "/Response/Code") & "'")
            ' Each returned Product is matched by its Sku. Only the first matching row receives
            ' the id, so duplicate SKU rows after it and SKUs the store did not return keep a null
            ' CoreCommerceProductID.
            Dim Products As XPathNodeIterator = Doc.Select("/Response/List/Product")
            While Products.MoveNext
                Dim ProductsBySKU() As DataRowView = AvailabilityBySKU.FindRows(GetXPathValue( _
                 Products.Current, "Sku"))
                If ProductsBySKU IsNot Nothing AndAlso ProductsBySKU.Length > 0 Then _
                 ProductsBySKU(0)("CoreCommerceProductID") = GetXPathValue(Products.Current, "@id")
            End While
        End Sub

        Public Sub UploadInventory(ByVal ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
            Dim ProductIDsBySKU As New List(Of String)
            ' The id column is added to the caller's table; calling this twice on the same table
            ' would fail because the column name already exists.
            ProductAvailability.Columns.Add("CoreCommerceProductID", GetType(String))
            ' Sorted on SKU so CollectProductIDs can use FindRows.
            Dim AvailabilityBySKU As New DataView(ProductAvailability, "", "SKU", DataViewRowState.CurrentRows)
            Dim I As Integer
            For Each Item As DataRow In ProductAvailability.Rows
                ProductIDsBySKU.Add(Item("SKU"))
                ' SKUs are sent in batches of 100. With 250 rows, batches go out at rows 100 and
                ' 200 (I=1, 2) and the remaining 50 go out after the loop with I=3. With exactly
                ' 200 rows, the list is empty after the loop, so that final call sends nothing.
                If ProductIDsBySKU.Count < 100 Then Continue For
                I += 1
                CollectProductIDs(ProductIDsBySKU, AvailabilityBySKU, I)
                ProductIDsBySKU.Clear()
            Next
            I += 1
            CollectProductIDs(ProductIDsBySKU, AvailabilityBySKU, I)
            ProductIDsBySKU.Clear()
            Dim Request As New StringBuilder
            ' Rebuilt with a filter so that only rows that received a store id are uploaded; the
            ' Count used for the List length therefore matches the loop below.
            AvailabilityBySKU = New DataView(ProductAvailability, _
             "NOT CoreCommerceProductID IS NULL", "SKU", DataViewRowState.CurrentRows)
            UpdateRequestPreamble("ACTION_TYPE_PRODUCT_EDIT", AvailabilityBySKU.Count, Request)
            For Each Availability As DataRowView In AvailabilityBySKU
                Request.Append("<Product id=""")
                Request.Append(EscapeHTML(Availability("CoreCommerceProductID")))
                Request.Append(""">")
                Request.Append("<InventoryLevel>")
                ' Math.Floor rounds down, so 3.7 is sent as 3 and -1.2 as -2.
                Request.Append(Math.Floor(Availability("Quantity")))
                Request.Append("</InventoryLevel>")
                Request.Append("</Product>")
            Next
            UpdateRequestPostscript(Request)
            Dim Doc As XPathNavigator = _
                XmlRpc.PostRequestReturnXml(Template.Url, Request.ToString, _
                TempDirectory, "inventory", Template.WriteLog)
            If GetXPathValue(Doc, "/Response/Status") <> "SUCCESS_CODE" Then Throw New ACCTivateException _
                ("Web store returned error while uploading inventory.  " & _
                "Message: '" & GetXPathValue(Doc, "/Response/Message") & _
                "', Status: '" & GetXPathValue(Doc, "/Response/Status") & _
                "', Code: '" & GetXPathValue(Doc, "/Response/Code") & "'")
        End Sub

    End Class

End Namespace
