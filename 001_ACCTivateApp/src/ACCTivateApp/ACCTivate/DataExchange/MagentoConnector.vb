' Connects the data exchange to a Magento store over its XML-RPC API: it downloads orders,
' customers and carrier codes, and uploads stock quantities, shipments with tracking numbers, and
' order status changes. Each public operation logs in first to get a session token. It then queues
' calls as two-element arrays of method name and arguments, and sends them in multiCall batches,
' either through DoMultiCall or straight through XmlRpc. Each simplified XML reply is read with
' XPath, and the results are written into the caller's DataTables through sorted DataViews. Later
' steps read the columns that earlier steps fill (WebProductPK, WebOrderPK, CompleteInMagento,
' WebPackageID), so the order of those steps inside each method matters.
Imports LogicalOperator = ACCTivateApp.ACCTivate.DataExchange.LogicalOperator
Imports ComparisonOperator = ACCTivateApp.ACCTivate.DataExchange.ComparisonOperator
Imports FilterOperator = ACCTivateApp.ACCTivate.DataExchange.FilterOperator

Imports System.Globalization
Imports System.Xml.XPath
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Web

Namespace ACCTivateApp.ACCTivate.DataExchange

''' <summary>
''' Store connector for Magento; every remote call goes through the XmlRpc helper set up in the
''' constructor, and Cancel goes through that same helper.
''' </summary>
Public Class MagentoConnector
    Inherits ShoppingCartConnector
    Implements IGenericDownload, IUploadInventory, IUploadShipments, IUploadOrderStatusChanges, IDecryptCCNumbers, IDownloadCodes
    ''' <summary>
    ''' Read from the Development/VerboseLogging template option and passed to every XmlRpc post.
    ''' </summary>
    Private WriteLog As Boolean
    ''' <summary>
    ''' Created once in the constructor with the connector's Log; DecryptCCNumber only forwards to
    ''' it.
    ''' </summary>
    Private m_CCDecryptor As MagentoCCNumberDecryptor

    Public Overrides ReadOnly Property WebStoreType() As String
        Get
            Return "Magento"
        End Get
    End Property

    Public Sub New(ByVal State As ConnectorState)
        MyBase.New(State)
        ' Every DoCall, DoMultiCall, DoLogin and direct post uses this instance, so Cancel can
        ' stop whatever request is running.
        XmlRpc = New XmlRpc
        ' Falls back to False when the option is missing or cannot be read as a Boolean.
        WriteLog = Common.CBoolean(Template.GetOption("Development", "VerboseLogging"), False)
        m_CCDecryptor = New MagentoCCNumberDecryptor(Log)
    End Sub

    ''' <summary>
    ''' Sends one XML-RPC "call" with the session token, the Magento method path and its argument
    ''' array. Name is used as the label for the temp files written under TempDirectory.
    ''' </summary>
    Protected Function DoCall(ByVal SessionToken As String, ByVal Name As String, ByVal Request As String, ByVal Args() As Object) As String
        Return XmlRpc.PostXmlRpcReturnSimplifiedResult(TempDirectory, Name, Template.Url, XmlRpc.Request("call", SessionToken, Request, Args), WriteLog)
    End Function

    ''' <summary>
    ''' Builds a readable text form of call arguments, used only for fault log entries. Nested
    ''' arrays become parenthesised lists and hashtables become {key =&gt; value} maps. For example,
    ''' a call holding a hashtable that maps "sku" to a hashtable mapping "eq" to "ABC" is written
    ''' {'sku' =&gt; {'eq' =&gt; 'ABC'}}. Nothing is written as ''.
    ''' </summary>
    Private Function FormatMagentoParameters(ByVal Value As Object) As String
        If Value Is Nothing Then Return "''"
        If TypeOf (Value) Is Integer Or TypeOf (Value) Is Double Or TypeOf (Value) Is Decimal Or TypeOf (Value) Is Boolean Then Return CStr(Value)
        If TypeOf (Value) Is String Then Return "'" & CStr(Value) & "'"
        If IsDBNull(Value) Then Return "<null>"
        If TypeOf (Value) Is Date Then Return CDate(Value).ToString("yyyyMMddTHH\:mm\:ss")
        If TypeOf (Value) Is Array Then
            Dim sb As New Text.StringBuilder
            sb.Append("(")
            ' Walks the array's own lower and upper bounds and recurses, so nested arrays and
            ' hashtables inside are formatted too. New Object(){5, "x"} becomes (5, 'x').
            For i As Integer = LBound(DirectCast(Value, Array), 1) To UBound(DirectCast(Value, Array), 1)
                sb.Append(FormatMagentoParameters(Value(i)))
                If i <> UBound(DirectCast(Value, Array), 1) Then sb.Append(", ")
            Next
            sb.Append(")")
            Return sb.ToString
        End If
        If TypeOf (Value) Is Hashtable Then
            Dim sb As New Text.StringBuilder
            sb.Append("{")
            ' Starts False, so no separator comes before the first pair; it is set True after each
            ' pair so that every later pair gets a comma.
            Dim first As Boolean
            For Each key As Object In DirectCast(Value, Hashtable).Keys
                If first Then sb.Append(", ")
                sb.Append(FormatMagentoParameters(key))
                sb.Append(" => ")
                sb.Append(FormatMagentoParameters(DirectCast(Value, Hashtable).Item(key)))
                first = True
            Next
            sb.Append("}")
            Return sb.ToString
        End If
        ' Any type not handled above is written as a placeholder instead of throwing, so logging a
        ' fault cannot itself fail.
        Return "<unknown>"
    End Function

    ''' <summary>
    ''' Sends all Requests as one multiCall and logs each faulted entry with the call that caused
    ''' it. The raw result is returned whatever happened, and callers parse it again themselves.
    ''' Faults count as warnings unless LogFaultsAsErrors is set.
    ''' </summary>
    Protected Function DoMultiCall(ByVal SessionToken As String, ByVal Name As String, ByVal Requests() As Object, Optional ByVal LogFaultsAsErrors As Boolean = False) As String
        Dim result As String = XmlRpc.PostXmlRpcReturnSimplifiedResult(TempDirectory, Name, Template.Url, XmlRpc.Request("multiCall", SessionToken, Requests), WriteLog)

        Dim doc As XPathDocument = XmlRpc.NewXPathDocument(result, , True)
        Dim nav As XPathNavigator = doc.CreateNavigator
        Dim iter As XPathNodeIterator = nav.Select("/array/value")
        Dim index As Integer = 0
        ' Reply entries are matched to Requests by position. This only works because Magento
        ' returns one /array/value per request, in the same order.
        Do While iter.MoveNext
            If GetXPathValue(iter.Current, "isFault") = "1" Then
                Dim call_ As String = ""
                ' The bounds check keeps a reply with more entries than requests from indexing
                ' past the array; such extra faults are logged without the call text.
                If index <= UBound(Requests) Then call_ = Requests(index)(0) & " " & FormatMagentoParameters(Requests(index)(1))
                Dim faultcode As String = GetXPathValue(iter.Current, "faultCode")
                Dim faultmessage As String = GetXPathValue(iter.Current, "faultMessage")
                ' Fault 101 "Product not exists." is not logged. It happens routinely when a local
                ' SKU has no product in the store.
                If Not (faultcode = "101" And faultmessage = "Product not exists.") Then
                    Log.LogNote("Call " & If(call_ = "", "", call_ & " ") & "resulted in exception #" & faultcode & ": " & faultmessage, If(LogFaultsAsErrors, Log.EntryType.ErrorNote, Log.EntryType.WarningNote))
                End If
            End If
            index += 1
        Loop

        Return result
    End Function

    ''' <summary>
    ''' Every public operation calls this before anything else. The returned string is the session
    ''' token passed to all later calls in that operation, and nothing here caches or reuses it
    ''' between operations.
    ''' </summary>
    Protected Function DoLogin() As String
        Return XmlRpc.PostXmlRpcReturnSimplifiedResult(TempDirectory, "", Template.Url, XmlRpc.Request("login", Template.Username, Template.Password), WriteLog)
    End Function

    Public Overrides Sub Cancel()
        XmlRpc.Cancel()
    End Sub

    ''' <summary>
    ''' Caps the count at the total, so a final update never reports more than the total. The pair
    ''' (-1, 0) is sent after each phase; Math.Min keeps the -1 unchanged.
    ''' </summary>
    Private Sub SetProgress(ByVal Description As String, ByVal Count As Integer, ByVal Total As Integer)
        State.Progress.SetProgress(Description & " " & Math.Min(Count, Total) & " / " & Total, Math.Min(Count, Total), Total)
    End Sub

    ''' <summary>
    ''' Runs in two phases. First it looks up Magento product IDs by SKU and stores them in an added
    ''' WebProductPK column. Then it updates the stock quantity of every row that got an ID. Both
    ''' phases send batches of 100 calls.
    ''' </summary>
    Public Sub UploadInventory(ProductAvailability As System.Data.DataTable) Implements IUploadInventory.UploadInventory
        Dim SessionToken As String = ""
        Dim ProductListCalls As New ArrayList
        Dim ProductQtyCalls As New ArrayList
        '-----
        SessionToken = DoLogin()
        Dim Result As String
        Dim ExportByAlternateProductID As Boolean = Common.CBoolean(Template.GetOption("Inventory", "ExportByAlternateProductID"))
        ' Adds the column that ProcessProductInfoCalls fills in. Rows with no matching store
        ' product leave it empty and are skipped in the second phase. Adding the column fails if
        ' the table already has a column of this name, so a table cannot be passed in twice.
        ProductAvailability.Columns.Add("WebProductPK", GetType(String))
        ' The view is sorted by SKU so that FindRows can look up rows by the sku returned in each
        ' list reply.
        Dim ProductAvailabilityBySKU As New DataView(ProductAvailability, "", "SKU", DataViewRowState.CurrentRows)
        Dim XCount As Integer = 0
        Dim Count As Integer = 0
        SetProgress("Getting IDs", 0, ProductAvailability.Rows.Count)
        For Each Row In ProductAvailability.Rows
            Dim where As New Hashtable
            ' Each product gets its own catalog_product.list call, filtered by sku equals this
            ' row's SKU. The filter is {sku => {eq => value}}.
            where.Add("eq", Row("SKU"))
            Dim parameters As New Hashtable
            parameters.Add("sku", where)
            ProductListCalls.Add(New Object() {"catalog_product.list", New Object() {parameters}})
            ' Flushes every 100 queued lookups. With 250 rows this gives multiCalls
            ' export_catalog_product_list_1 and _2 of 100 each, and the final flush after the loop
            ' sends _3 with 50.
            If ProductListCalls.Count >= 100 Then
                ProcessProductInfoCalls(SessionToken, ProductAvailabilityBySKU, ProductListCalls, XCount)
                SetProgress("Getting IDs", Count, ProductAvailability.Rows.Count)
            End If
            Count += 1
        Next
        '-----
        ProcessProductInfoCalls(SessionToken, ProductAvailabilityBySKU, ProductListCalls, XCount)
        SetProgress("", -1, 0)
        '-----
        XCount = 0
        Count = 0
        SetProgress("Exporting Qtys", 0, ProductAvailability.Rows.Count)
        For Each Row As DataRow In ProductAvailability.Rows
            ' Concatenating with "" turns DBNull into an empty string, so rows with no product ID
            ' are skipped.
            If Row("WebProductPK") & "" <> "" Then
                Dim set_ As New Hashtable
                ' Quantity must convert to Decimal; a DBNull quantity makes this assignment throw.
                Dim q As Decimal = Row("Quantity")
                set_.Add("qty", q)
                ' The stock flag follows the quantity. Any positive quantity marks the item in
                ' stock; zero or a negative quantity marks it out of stock.
                set_.Add("is_in_stock", If(q > 0, 1, 0))
                ProductQtyCalls.Add(New Object() {"cataloginventory_stock_item.update", New Object() {Row("WebProductPK"), set_}})
                If ProductQtyCalls.Count >= 100 Then
                    XCount += 1
                    ' XCount was reset to 0 for this phase, so the file labels number 1, 2, ...
                    ' separately from the lookup phase.
                    Result = DoMultiCall(SessionToken, "export_cataloginventory_stock_item_update_" & XCount, ProductQtyCalls.ToArray, False)
                    ProductQtyCalls.Clear()
                    SetProgress("Exporting Qtys", Count, ProductAvailability.Rows.Count)
                End If
            End If
            Count += 1
        Next
        Result = ""
        ' Sends the leftover updates that did not reach a batch of 100.
        If ProductQtyCalls.Count > 0 Then
            XCount += 1
            Result = DoMultiCall(SessionToken, "export_cataloginventory_stock_item_update_" & XCount, ProductQtyCalls.ToArray, False)
        End If
        SetProgress("", -1, 0)
    End Sub

    ''' <summary>
    ''' Sends the queued product lookups as one multiCall and writes each returned product_id into
    ''' the WebProductPK of the row with that SKU. Count is ByRef so the caller's batch number keeps
    ''' going across calls, and the list is always cleared so the caller can start refilling it.
    ''' </summary>
    Private Sub ProcessProductInfoCalls(ByVal SessionToken As String, ByVal ProductAvailabilityBySKU As DataView, _
                                        ByVal ProductListCalls As ArrayList, ByRef Count As Integer)
        Dim Result As String = ""
        If ProductListCalls.Count > 0 Then
            Count += 1
            Result = DoMultiCall(SessionToken, "export_catalog_product_list_" & Count, ProductListCalls.ToArray, False)
        End If
        If Result <> "" Then
            Dim doc As XPathDocument = XmlRpc.NewXPathDocument(Result, , True)
            Dim nav As XPathNavigator = doc.CreateNavigator
            ' Each list call returns an array of matching products, so the product records sit one
            ' array level deeper than the per-call reply values.
            Dim iter As XPathNodeIterator = nav.Select("/array/value/array/value")
            Do While iter.MoveNext
                Dim SKU As String = GetXPathValue(iter.Current, "sku")
                Dim ProductID As String = GetXPathValue(iter.Current, "product_id")
                Dim drs As DataRowView() = ProductAvailabilityBySKU.FindRows(SKU)
                ' Only the first row with a given SKU gets the ID. Later rows with the same SKU
                ' keep an empty WebProductPK and are skipped in the quantity phase.
                If drs IsNot Nothing AndAlso UBound(drs) >= 0 Then
                    drs(0)("WebProductPK") = ProductID
                End If
            Loop
        End If
        ProductListCalls.Clear()
    End Sub

    ''' <summary>
    ''' Removes and returns up to Count items from the front of List, so a caller can loop until
    ''' List is empty. For example, 120 queued calls taken 50 at a time come out as 50, 50 and then
    ''' 20.
    ''' </summary>
    Private Shared Function Grab(ByVal List As ArrayList, ByVal Count As Integer) As ArrayList
        Dim Result As ArrayList
        If List.Count = 0 Then
            Result = New ArrayList
        ElseIf List.Count <= Count Then
            Result = List.GetRange(0, List.Count).Clone
        Else
            Result = List.GetRange(0, Count).Clone
        End If
        ' Removes exactly as many items as were copied. An empty list stays empty, which ends the
        ' callers' loops.
        List.RemoveRange(0, Result.Count)
        Return Result
    End Function

    ''' <summary>
    ''' Syncs shipments in stages. It reads each order's Magento ID and state, finds the order's
    ''' existing shipments, and removes the tracks on shipments already linked to a package. It then
    ''' creates shipments for packages that lack one, adds a track for every package with a shipment
    ''' and a tracking number, and finally saves the new WebPackageIDs. Each stage fills the call
    ''' list for the next one and sends it in batches of 50.
    ''' </summary>
    Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
        Dim SessionToken As String = ""
        Dim Result As String
        Dim doc As XPathDocument
        Dim nav As XPathNavigator
        Dim iter, iter2 As XPathNodeIterator
        Dim ApiCalls As New ArrayList
        Dim ShipmentListCalls As New ArrayList
        Dim ShipmentInfoCalls As New ArrayList
        Dim CreateShipmentCalls As New ArrayList
        Dim AddTracksCalls As New ArrayList
        Dim RemoveTracksCalls As New ArrayList
        Dim Batch As ArrayList
        Dim Codes As New List(Of Code)
        '-----
        Dim OneShipmentPerOrder As Boolean = Common.CBoolean(Template.GetOption("Shipment", "OneShipmentPerOrder"))
        ' Items are looked up by the package GUID when shipment item quantities are built in
        ' per-package mode.
        Dim ItemsByGUIDShipmentPack As New DataView(TrackingNumbers.Items, "", "GUIDShipmentPack", DataViewRowState.CurrentRows)
        Dim ExportByCarrier As Boolean = Common.CBoolean(Template.GetOption("Shipment", "Carrier"))
        SessionToken = DoLogin()
        '-----
        Dim Orders As DataTable = TrackingNumbers.Orders
        ' Filled from order.info replies. Orders that Magento does not return keep DBNull in both
        ' columns, and the later create steps skip them.
        Orders.Columns.Add("WebOrderPK", GetType(String))
        Orders.Columns.Add("CompleteInMagento", GetType(Boolean))
        Dim OrdersByOrderNumber As New DataView(Orders, "", "WebOrderNumber", DataViewRowState.CurrentRows)
        Dim Packages As DataTable = TrackingNumbers.Packages
        Dim PackagesByOrderNumber As New DataView(Packages, "", "WebOrderNumber", DataViewRowState.CurrentRows)
        ' Two views on the same Packages table: one finds the packages of an order, the other
        ' finds the package whose WebPackageID equals a Magento shipment increment_id.
        Dim PackagesByWebPackageID As New DataView(Packages, "", "WebPackageID", DataViewRowState.CurrentRows)
        For Each Row As DataRow In Orders.Rows
            ' The order number is passed as the only argument of order.info rather than inside an
            ' argument array.
            ApiCalls.Add(New Object() {"order.info", Row("WebOrderNumber")})
        Next
        '-----
        Dim XCount As Integer = 1
        Do While ApiCalls.Count > 0
            Batch = Grab(ApiCalls, 50)
            Result = DoMultiCall(SessionToken, "export_order_info_" & XCount, Batch.ToArray, False)
            XCount += 1
            If Result <> "" Then
                doc = XmlRpc.NewXPathDocument(Result, , True)
                nav = doc.CreateNavigator
                iter = nav.Select("/array/value")
                Do While iter.MoveNext
                    Dim OrderID As String = GetXPathValue(iter.Current, "order_id")
                    Dim OrderState As String = GetXPathValue(iter.Current, "state")
                    ' A reply without order_id, such as a fault for an unknown order, queues no
                    ' shipment lookup and leaves the order row's columns as DBNull.
                    If OrderID <> "" Then
                        Dim NewFilters As New Hashtable
                        Dim NewFilter As New Hashtable
                        NewFilter.Add("eq", OrderID)
                        NewFilters.Add("order_id", NewFilter)
                        ShipmentListCalls.Add(New Object() {"sales_order_shipment.list", New Object() {NewFilters}})
                        ' Replies are matched to order rows by increment_id (the order number),
                        ' not by position in the batch.
                        Dim rows As DataRowView() = OrdersByOrderNumber.FindRows(GetXPathValue(iter.Current, "increment_id"))
                        If rows IsNot Nothing AndAlso UBound(rows) >= 0 Then
                            rows(0)("WebOrderPK") = OrderID
                            ' Only the Magento state "complete" counts as complete. Any other
                            ' state lets new shipments be created for the order.
                            rows(0)("CompleteInMagento") = (OrderState = "complete")
                        End If
                    End If
                Loop
            End If
        Loop
        '-----
        XCount = 1
        Do While ShipmentListCalls.Count > 0
            Batch = Grab(ShipmentListCalls, 50)
            Result = DoMultiCall(SessionToken, "export_sales_order_shipment_list_" & XCount, Batch.ToArray, False)
            XCount += 1
            If Result <> "" Then
                doc = XmlRpc.NewXPathDocument(Result, , True)
                nav = doc.CreateNavigator
                ' Collects the increment_id of every shipment returned for every order;
                ' shipment.info is fetched for each one.
                iter = nav.Select("/array/value/array/value/increment_id")
                Do While iter.MoveNext
                    If iter.Current.Value <> "" Then
                        ShipmentInfoCalls.Add(New Object() {"sales_order_shipment.info", New Object() {iter.Current.Value}})
                    End If
                Loop
            End If
        Loop
        '-----
        XCount = 1
        Do While ShipmentInfoCalls.Count > 0
            Batch = Grab(ShipmentInfoCalls, 50)
            Result = DoMultiCall(SessionToken, "export_sales_order_shipment_info_" & XCount, Batch.ToArray, False)
            XCount += 1
            If Result <> "" Then
                doc = XmlRpc.NewXPathDocument(Result, , True)
                nav = doc.CreateNavigator
                iter = nav.Select("/array/value")
                Do While iter.MoveNext
                    iter2 = iter.Current.Select("tracks/array/value/track_id")
                    ' Tracks are removed only from shipments that some package already holds as
                    ' its WebPackageID. Shipments the local data does not know about keep their
                    ' tracks.
                    Dim rows As DataRowView() = PackagesByWebPackageID.FindRows(GetXPathValue(iter.Current, "increment_id"))
                    If rows IsNot Nothing AndAlso UBound(rows) >= 0 Then
                        Do While iter2.MoveNext
                            ' Each track is removed by the shipment increment_id and the track_id,
                            ' so the tracks added at the end replace the old ones instead of
                            ' adding duplicates.
                            RemoveTracksCalls.Add(New Object() {"sales_order_shipment.removeTrack", _
                                                                New Object() {GetXPathValue(iter.Current, "increment_id"), iter2.Current.Value}})
                        Loop
                    End If
                Loop
            End If
        Loop
        '-----
        XCount = 1
        Do While RemoveTracksCalls.Count > 0
            Batch = Grab(RemoveTracksCalls, 50)
            ' The results are not parsed; faults are only logged by DoMultiCall.
            Result = DoMultiCall(SessionToken, "export_remove_track_" & XCount, Batch.ToArray, False)
            XCount += 1
        Loop
        '-----

        If Not OneShipmentPerOrder Then
            'We would like to modify this item to create SO shipments
            'at the Order and SKU Level rather than at the Order Level only.
            'For the current Tracking Number, Package, Item download
            'you get three arrays - Order Tracking, Package. Item. 
            'Does the table for the shipment item have a unique ID that maps to the
            'sales_order_item_id item that we have brought up from the last get
            'product call
            For Each prow As DataRow In Packages.Rows
                ' The package's order row, or Nothing when the package's order number is not among
                ' Orders.
                Dim w As DataRow
                w = OrdersByOrderNumber.FindRow(prow("WebOrderNumber"))
                ' Only packages with no WebPackageID yet get a new shipment. Packages already
                ' linked keep theirs and only get their tracks renewed.
                If prow("WebPackageID") & "" = "" Then 'newly created
                    ' Requires that Magento returned the order and that its state is not complete.
                    If w IsNot Nothing AndAlso Not IsDBNull(w("CompleteInMagento")) AndAlso Not w.Field(Of Boolean)("CompleteInMagento") Then
                        '----
                        Dim hash As New Hashtable
                        Dim rows As DataRowView() = ItemsByGUIDShipmentPack.FindRows(prow("GUIDShipmentPack"))
                        For Each row As DataRowView In rows
                            If row("WebOrderLineID") & "" <> "" Then
                                ' Maps each order line ID to its quantity in this package, so the
                                ' shipment covers only this package's items. Lines without a
                                ' WebOrderLineID are left out. If two items share a line ID, the
                                ' later quantity replaces the earlier one.
                                hash(CInt2(row("WebOrderLineID"), 0)) = CInt2(row("Quantity"), 0)
                            End If
                        Next
                        '-----
                        CreateShipmentCalls.Add(New Object() {"sales_order_shipment.create", New Object() {prow("WebOrderNumber"), hash}})
                    Else
                        'The order has already been shipped in Magento
                    End If
                End If
            Next
            '-----
            XCount = 1
            Do While CreateShipmentCalls.Count > 0
                Batch = Grab(CreateShipmentCalls, 50)
                Result = DoMultiCall(SessionToken, "export_sales_order_shipment_create_" & XCount, Batch.ToArray, False)
                XCount += 1
                If Result <> "" Then
                    doc = XmlRpc.NewXPathDocument(Result, , True)
                    nav = doc.CreateNavigator
                    iter = nav.Select("/array/value")
                    Dim index As Integer = 0
                    ' Reply values line up with Batch by position, so index moves forward for
                    ' every value, including faults without a shipment number, to keep the next
                    ' reply matched to its own call.
                    Do While iter.MoveNext
                        Dim ShipmentNumber As String = GetXPathValue(iter.Current, "text()")
                        If ShipmentNumber <> "" Then
                            ' Element 1 of a queued call is its argument array, and element 0 of
                            ' that is the order number the create call was made for.
                            Dim WebOrderNumber As String = Batch(index)(1)(0)
                            Dim rows As DataRowView() = PackagesByOrderNumber.FindRows(WebOrderNumber)
                            If rows IsNot Nothing AndAlso UBound(rows) >= 0 Then
                                For Each prow2 As DataRowView In rows
                                    ' Gives the new shipment number to the first package of the
                                    ' order that still has no WebPackageID. When several creates
                                    ' were made for one order, their replies fill the packages one
                                    ' after another.
                                    If prow2.Row("WebPackageID") & "" = "" Then
                                        prow2.Row("WebPackageID") = ShipmentNumber
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                        index += 1
                    Loop
                End If
            Loop
        Else
            ' One shipment per order: if any package of an open order is already linked to a
            ' shipment, the other packages reuse that number. A new shipment is requested only
            ' when none is linked.
            For Each row As DataRow In Orders.Rows
                If Not IsDBNull(row("CompleteInMagento")) AndAlso Not row.Field(Of Boolean)("CompleteInMagento") Then
                    Dim rows As DataRowView() = PackagesByOrderNumber.FindRows(row("WebOrderNumber"))
                    If rows IsNot Nothing AndAlso UBound(rows) >= 0 Then
                        Dim shipmentnumber As String = ""
                        For Each row2 As DataRowView In rows
                            If row2.Row("WebPackageID") & "" <> "" Then
                                shipmentnumber = row2.Row("WebPackageID") & ""
                                Exit For
                            End If
                        Next
                        If shipmentnumber <> "" Then
                            For Each row2 As DataRowView In rows
                                If row2.Row("WebPackageID") & "" = "" Then
                                    row2.Row("WebPackageID") = shipmentnumber
                                End If
                            Next
                        Else
                            ' An empty item hashtable is passed for the items, so the create call
                            ' names no specific order lines.
                            CreateShipmentCalls.Add(New Object() {"sales_order_shipment.create", _
                                                                  New Object() {row("WebOrderNumber"), New Hashtable}})
                        End If
                    End If
                End If
            Next
            '-----
            XCount = 1
            Do While CreateShipmentCalls.Count > 0
                Batch = Grab(CreateShipmentCalls, 50)
                Result = DoMultiCall(SessionToken, "export_sales_order_shipment_create_" & XCount, Batch.ToArray, False)
                XCount += 1
                If Result <> "" Then
                    doc = XmlRpc.NewXPathDocument(Result, , True)
                    nav = doc.CreateNavigator
                    iter = nav.Select("/array/value")
                    Dim index As Integer = 0
                    Do While iter.MoveNext
                        Dim ShipmentNumber As String = GetXPathValue(iter.Current, "text()")
                        If ShipmentNumber <> "" Then
                            Dim WebOrderNumber As String = Batch(index)(1)(0)
                            Dim rows As DataRowView() = PackagesByOrderNumber.FindRows(WebOrderNumber)
                            If rows IsNot Nothing AndAlso UBound(rows) >= 0 Then
                                ' Unlike per-package mode, every package of the order still
                                ' lacking a WebPackageID gets this one shipment number.
                                For Each row As DataRowView In rows
                                    If row.Row("WebPackageID") & "" = "" Then
                                        row.Row("WebPackageID") = ShipmentNumber
                                    End If
                                Next
                            End If
                        End If
                        index += 1
                    Loop
                End If
            Loop
        End If
        '-----
        'we would like to update the codes that store the carrier information.. 
        'instead of being preset. 
        If ExportByCarrier Then
            'done so that the tracking info is not clobbered by setting carrier to custom
            Codes = DownloadCodes()
        End If

        For Each row As DataRow In TrackingNumbers.Packages.Rows
            If row("WebPackageID") & "" <> "" AndAlso row("TrackingNumber") & "" <> "" Then
                If row("Carrier") & "" <> "" Then
                    Dim carrier As String = CStr2(row("Carrier"))
                    ' With carrier export on, the package's Carrier text is looked up among the
                    ' downloaded carrier codes. When there is no match, or the option is off, the
                    ' code "custom" is sent. The original carrier text is still sent as the track
                    ' title.
                    Dim c As Code = If(ExportByCarrier, Code.Find(Codes, "Carrier", "", carrier), Nothing) 'if carrier exists take that. .. it is the default behaviour. 
                    carrier = If(c Is Nothing, "custom", c.ID)
                    AddTracksCalls.Add(New Object() {"sales_order_shipment.addTrack", _
                                                     New Object() {row("WebPackageID"), carrier, row("Carrier"), row("TrackingNumber")}})
                Else
                    Log.LogNote("Cannot export shipment information for order '" & row("OrderNumber") & "' because carrier is not set in order header.", Log.EntryType.WarningNote)
                End If
            End If
        Next
        '-----
        XCount = 1
        Do While AddTracksCalls.Count > 0
            Batch = Grab(AddTracksCalls, 50)
            Result = DoMultiCall(SessionToken, "export_sales_order_shipment_add_track_" & XCount, Batch.ToArray, False)
            XCount += 1
        Loop
        ' Saves the WebPackageID values set above, so the next run finds these packages already
        ' linked and only renews their tracks.
        TrackingNumbers.UpdateWebPackageIDs()
    End Sub

    ''' <summary>
    ''' Serialises the document without the XML declaration and returns the result as a string.
    ''' </summary>
    Private Function XmlDocumentToString( _
        ByVal Document As Xml.XmlDocument) As String
        Dim sw As New IO.StringWriter
        Dim xws As New Xml.XmlWriterSettings
        xws.OmitXmlDeclaration = True
        Dim xw As Xml.XmlWriter = Xml.XmlWriter.Create(sw, xws)
        Document.Save(xw)
        Return sw.ToString
    End Function

    ''' <summary>
    ''' Converts the two local field names that differ from Magento's; all other names pass through
    ''' unchanged. For example, OrderDate becomes created_at.
    ''' </summary>
    Private Shared Function FieldToMagento(ByVal Field As String) As String
        If Field = "OrderNumber" Then Return "increment_id"
        If Field = "OrderDate" Then Return "created_at"
        Return Field
    End Function

    ''' <summary>
    ''' Turns a filter tree into Magento's filter hashtable of field =&gt; {operator =&gt; value}.
    ''' Comparisons become single entries. And merges its children field by field. Or is accepted
    ''' only as a list of equality tests on one field and becomes an "in" filter. Anything else
    ''' throws an ACCTivateException.
    ''' </summary>
    Private Shared Function FiltersToMagento(ByVal Filters As FilterOperator) As Hashtable
        If Filters Is Nothing Then Return Nothing
        Dim Filters2 As New Hashtable
        If TypeOf (Filters) Is ComparisonOperator Then
            Dim Op As String = Filters.Op
            Dim DictionaryKey As String = FieldToMagento(CType(Filters, ComparisonOperator).Field)
            Dim DictionaryValue As Object = CType(Filters, ComparisonOperator).Value
            ' Maps the six comparison symbols to Magento's operator keys. For example, ">="
            ' becomes "gteq".
            If Filters.Op = "=" Then
                Op = "eq"
            ElseIf Filters.Op = "<>" Then
                Op = "neq"
            ElseIf Filters.Op = ">" Then
                Op = "gt"
            ElseIf Filters.Op = "<" Then
                Op = "lt"
            ElseIf Filters.Op = ">=" Then
                Op = "gteq"
            ElseIf Filters.Op = "<=" Then
                Op = "lteq"
            Else
                Throw New ACCTivateException("Unknown comparison operator '" & Op & "'")
            End If
            Dim NewFilter As New Hashtable
            NewFilter.Add(Op, DictionaryValue)
            Filters2.Add(DictionaryKey, NewFilter)
            Return Filters2
        ElseIf TypeOf (Filters) Is LogicalOperator Then
            If String.Compare(CType(Filters, LogicalOperator).Op, "And", True) = 0 Then
                Filters2 = New Hashtable
                For Each subfilter As FilterOperator In CType(Filters, LogicalOperator).Operations
                    Dim f As Hashtable = FiltersToMagento(subfilter)
                    If f IsNot Nothing Then
                        For Each key In f.Keys
                            ' When two children of an And test the same field, their operators are
                            ' merged into one inner hashtable. Two children using the same field
                            ' and the same operator make Hashtable.Add throw.
                            If Filters2.Contains(key) Then
                                Dim IncomingFilters As Hashtable = f.Item(key)
                                Dim ExistingFilters As Hashtable = Filters2.Item(key)
                                For Each key2 In IncomingFilters.Keys
                                    ExistingFilters.Add(key2, IncomingFilters.Item(key2))
                                Next
                                ' A gteq plus an lteq on one field is rewritten as an inclusive
                                ' from/to range. For example, OrderDate >= d1 And OrderDate <= d2
                                ' becomes created_at => {from => d1, to => d2}.
                                If ExistingFilters.ContainsKey("gteq") And ExistingFilters.ContainsKey("lteq") Then
                                    ExistingFilters.Add("from", ExistingFilters.Item("gteq"))
                                    ExistingFilters.Add("to", ExistingFilters.Item("lteq"))
                                    ExistingFilters.Remove("lteq")
                                    ExistingFilters.Remove("gteq")
                                End If
                            Else
                                ' The child's inner hashtable is stored as it is, so a later merge
                                ' on this field changes that same object.
                                Filters2.Add(key, f.Item(key))
                            End If
                        Next
                    End If
                Next
                Return Filters2
            ElseIf String.Compare(CType(Filters, LogicalOperator).Op, "Or", True) = 0 Then
                'Don't support another logical operators besides OR. Multiple OR operators only for one key. This
                'operator can be used in IN queries only.
                '-----
                Dim InPart As New ArrayList
                Filters2 = New Hashtable
                ' The first operand sets the field that every other operand must also test.
                If CType(Filters, LogicalOperator).Operations.Count <= 0 Then Throw New ACCTivateException("Logical OR operator must have one or more parameters.")
                If TypeOf (CType(Filters, LogicalOperator).Operations.Item(0)) IsNot ComparisonOperator Then Throw New ACCTivateException _
                    ("Logical OR operator must be used for IN operations only.")
                Dim DictionaryKey As String = FieldToMagento(CType(CType(Filters, LogicalOperator).Operations.Item(0), ComparisonOperator).Field)
                For Each subfilter As FilterOperator In CType(Filters, LogicalOperator).Operations
                    If TypeOf (subfilter) Is ComparisonOperator AndAlso _
                        CType(subfilter, ComparisonOperator).Op = "=" AndAlso _
                        FieldToMagento(CType(subfilter, ComparisonOperator).Field) = DictionaryKey Then
                        ' For example, OrderNumber = A Or OrderNumber = B becomes increment_id =>
                        ' {in => (A, B)}. A different field or any operator other than "=" throws.
                        InPart.Add(CType(subfilter, ComparisonOperator).Value)
                    Else
                        Throw New ACCTivateException("Logical OR must be used for IN operations only.")
                    End If
                Next
                Dim InCollection As New Hashtable
                InCollection.Add("in", InPart.ToArray)
                Filters2.Add(DictionaryKey, InCollection)
                Return Filters2
            Else
                Throw New ACCTivateException("Unknown logical operator '" & CType(Filters, LogicalOperator).Op & "'.")
            End If
        Else
            Throw New ACCTivateException("Unknown filter operator.")
        End If
    End Function

    ''' <summary>
    ''' Limits a filter to the stores listed in the Source/StoreIDs option. "1, 2" turns F into
    ''' And(F, Or(store_id = 1, store_id = 2)), which FiltersToMagento then converts to F's entries
    ''' plus store_id =&gt; {in =&gt; (1, 2)}. When the option is blank, the filter is returned
    ''' unchanged.
    ''' </summary>
    Private Function FilterByWebStore(ByVal Filters As FilterOperator) As FilterOperator
        Dim filters2 As FilterOperator
        ' Splits the option on commas and trims each part. A blank option still gives one element,
        ' which is why only the first entry is checked below.
        Dim StoreIDs() As String = ObjectExtensions.Map(Of String, String)(Split(Template.GetOption("Source", "StoreIDs"), ","), AddressOf Trim)
        If StoreIDs(0) <> "" Then
            Dim newFilters As New List(Of FilterOperator)
            Dim rootFilters As New List(Of FilterOperator)
            For Each StoreID As String In StoreIDs
                ' Store IDs are turned into integers with 0 passed to CInt2 as the fallback.
                newFilters.Add(New ComparisonOperator("store_id", "=", CInt2(StoreID, 0)))
            Next
            rootFilters.Add(Filters)
            rootFilters.Add(New LogicalOperator("Or", newFilters))
            filters2 = New LogicalOperator("And", rootFilters)
            '-----
        Else
            filters2 = Filters
        End If
        Return filters2
    End Function

    Public Function DecryptCCNumber(EncryptionKey As String, Value As String) As String Implements IDecryptCCNumbers.DecryptCCNumber
        Return m_CCDecryptor.DecryptCCNumber(EncryptionKey, Value)
    End Function

    ''' <summary>
    ''' Downloads orders matching Filters and, when a customer file name is given, their customers
    ''' with addresses. The raw replies are written as XML files in TempDirectory and run through
    ''' XSLT into the output files. Orders are fetched in stages: a list of numbers first, then the
    ''' full details of each unique number.
    ''' </summary>
    Public Sub Download(ByVal Filters As ACCTivate.DataExchange.FilterOperator, ByVal OrdersOutFilename As String, ByVal CustomersOutFilename As String) Implements IGenericDownload.Download
        Dim SessionToken As String = ""
        Dim ResponseText As String
        Dim Result As String
        Dim Result2 As String
        Dim doc As XPathDocument
        Dim nav As XPathNavigator
        Dim iter As XPathNodeIterator
        Dim OutstandingOrderIDs As New Hashtable        'use lcased key
        Dim OutstandingCustomerIDs As New Hashtable     'use lcased key
        Dim ApiCalls_GetOrderNumbers As New ArrayList
        Dim ApiCalls_GetOrders As New ArrayList
        Dim ApiCalls_GetCustomers As New ArrayList
        Dim ApiCalls_GetAddresses As New ArrayList
        Dim ApiCalls_GetAddressInfo As New ArrayList
        Dim args As New Hashtable
        '-----
        SessionToken = DoLogin()
        If Filters IsNot Nothing Then
            ' Only an exact, case-sensitive "Or" at the top level is split. Each branch becomes
            ' its own sales_order.list call, with the store filter added, because FiltersToMagento
            ' accepts Or only as an IN list.
            If TypeOf (Filters) Is LogicalOperator AndAlso _
                String.Compare(Filters.Op, "Or") = 0 Then
                'OR operator is used to join two filters with different
                'conditions. Do separate filtering for each subfilter.
                '-----
                For Each subfilter As FilterOperator In CType(Filters, LogicalOperator).Operations
                    args = FiltersToMagento(FilterByWebStore(subfilter))
                    ApiCalls_GetOrderNumbers.Add(New Object() {"sales_order.list", New Object() {args}})
                Next
            Else
                args = FiltersToMagento(FilterByWebStore(Filters))
                ApiCalls_GetOrderNumbers.Add(New Object() {"sales_order.list", New Object() {args}})
            End If
        Else
            ' With no filters, a single list call is sent with no argument array.
            ApiCalls_GetOrderNumbers.Add(New Object() {"sales_order.list"})
        End If
        '-----
        Result = XmlRpc.PostXmlRpcReturnSimplifiedResult(TempDirectory, "sales_order_list", _
                                                         Template.Url, XmlRpc.Request("multiCall", SessionToken, _
                                                                           ApiCalls_GetOrderNumbers.ToArray), _
                                                                           WriteLog)
        '------
        doc = XmlRpc.NewXPathDocument(Result, , True)
        nav = doc.CreateNavigator
        iter = nav.Select("array/value/array/value/increment_id")
        Do While iter.MoveNext
            ' Order numbers are de-duplicated case-insensitively by lower-casing the key. This
            ' matters when several Or branches return the same order.
            If iter.Current.Value <> "" AndAlso Not OutstandingOrderIDs.Contains(LCase(iter.Current.Value)) Then
                ApiCalls_GetOrders.Add(New Object() {"sales_order.info", iter.Current.Value})
                OutstandingOrderIDs.Add(LCase(iter.Current.Value), True)
            End If
        Loop
        If CustomersOutFilename <> "" Then
            ' Each customer is queued once, for both customer info and the address list, and only
            ' when a customer output file was requested.
            iter = nav.Select("array/value/array/value/customer_id")
            Do While iter.MoveNext
                If iter.Current.Value <> "" Then
                    If Not OutstandingCustomerIDs.Contains(LCase(iter.Current.Value)) Then
                        OutstandingCustomerIDs.Add(LCase(iter.Current.Value), True)
                        ApiCalls_GetCustomers.Add(New Object() {"customer.info", iter.Current.Value})
                        ApiCalls_GetAddresses.Add(New Object() {"customer_address.list", iter.Current.Value})
                    End If
                End If
            Loop
        End If
        '-----
        If ApiCalls_GetOrders.Count > 0 Then
            ' All order details go in one multiCall with no batching. Unlike DoMultiCall, this
            ' does not log faults.
            Result = XmlRpc.PostXmlRpcReturnSimplifiedResult(TempDirectory, "sales_order_info", Template.Url, XmlRpc.Request("multiCall", _
                                                                                                              SessionToken, ApiCalls_GetOrders.ToArray), _
                                                                                                              WriteLog)
            '-----
            Dim doc2 As Xml.XmlDocument = XmlRpc.NewXmlDocument(Result)
            nav = doc2.CreateNavigator
            '-----------------------------------------------------
            'change to unlimited Tax for bundles
            iter = nav.Select("/array/value/items/array/value")
            While iter.MoveNext
                Dim productType As String = GetXPathValue(iter.Current, "product_type")
                ' A bundle line with a tax_percent of 0 but a positive tax_amount has its own
                ' row_total and price set to 0, so the prices of its child lines are the ones
                ' kept.
                If productType = "bundle" Then
                    Dim taxPercent As String = CDec2(GetXPathValue(iter.Current, "tax_percent"), 0D)
                    Dim taxAmount As String = CDec2(GetXPathValue(iter.Current, "tax_amount"), 0D)
                    If (taxPercent = 0 And taxAmount > 0) Then
                        Dim iterPrice As XPathNodeIterator = iter.Current.Select("row_total")
                        If iterPrice.MoveNext Then
                            iterPrice.Current.SetValue(CDec(0).ToString(CultureInfo.NumberFormat))
                        End If
                        iterPrice = iter.Current.Select("price")
                        If iterPrice.MoveNext Then
                            iterPrice.Current.SetValue(CDec(0).ToString(CultureInfo.NumberFormat))
                        End If
                    End If
                    '-----
                Else
                    Dim parentItemId As String = GetXPathValue(iter.Current, "parent_item_id")
                    If parentItemId <> "" Then
                        ' Finds the sibling item whose item_id equals this child's parent_item_id,
                        ' meaning the bundle line the child belongs to.
                        Dim iterSelect As XPathNodeIterator = iter.Current.Select("../value[item_id = '" & parentItemId & "']") 'fix for bundle child items
                        If iterSelect.MoveNext Then
                            Dim ParentTaxPercent As String = CDec2(GetXPathValue(iterSelect.Current, "tax_percent"), 0D)
                            Dim ParentTaxAmount As String = CDec2(GetXPathValue(iterSelect.Current, "tax_amount"), 0D)
                            ' This is the opposite case from the bundle line above. When the
                            ' parent bundle keeps its price, the child's price is set to 0 so that
                            ' a price is kept on one side only. For example, a parent with
                            ' tax_percent 8 keeps its price, and each child's price and row_total
                            ' become 0.
                            If ParentTaxPercent <> 0 Or ParentTaxAmount = 0 Then
                                iterSelect = iter.Current.Select("row_total")
                                If iterSelect.MoveNext Then
                                    iterSelect.Current.SetValue(CDec(0).ToString(CultureInfo.NumberFormat))
                                End If
                                iterSelect = iter.Current.Select("price")
                                If iterSelect.MoveNext Then
                                    iterSelect.Current.SetValue(CDec(0).ToString(CultureInfo.NumberFormat))
                                End If
                            End If
                        End If
                    End If
                End If
            End While
            '-----
            Result = doc2.InnerXml
            'End of unlimited Tax for bundles
            '-----------------------------------------------------
            WebShoppingCartSync.WriteText(TempDirectory, "sales_order_info.xml", Result)
            ' The XSLT reads sales_order_info.xml from TempDirectory, so the file must be written
            ' before this call.
            State.Transform(Session.Application.Configuration.GetACCTivatePath, ImportOrdersXslt, "sales_order_info.xml", OrdersOutFilename)
        End If
        '-----
        If ApiCalls_GetCustomers.Count > 0 Then
            Result = XmlRpc.PostXmlRpcReturnSimplifiedResult(TempDirectory, "customer_info", Template.Url, _
                                                             XmlRpc.Request("multiCall", SessionToken, ApiCalls_GetCustomers.ToArray), _
                                                             WriteLog)
            WebShoppingCartSync.WriteText(TempDirectory, "customer_info.xml", Result)
            If ApiCalls_GetAddresses.Count > 0 Then
                Result2 = XmlRpc.PostXmlRpcReturnSimplifiedResult(TempDirectory, "customer_address_list", _
                                                                  Template.Url, XmlRpc.Request("multiCall", SessionToken, _
                                                                       ApiCalls_GetAddresses.ToArray), WriteLog)
                WebShoppingCartSync.WriteText(TempDirectory, "customer_address_list.xml", Result2)
                doc = XmlRpc.NewXPathDocument(Result2, , True)
                nav = doc.CreateNavigator
                ' Each address returned by any list call is queued once for customer_address.info.
                iter = nav.Select("array/value/array/value/customer_address_id")
                Do While iter.MoveNext
                    ApiCalls_GetAddressInfo.Add(New Object() {"customer_address.info", iter.Current.Value})
                Loop
                If ApiCalls_GetAddressInfo.Count > 0 Then
                    ResponseText = XmlRpc.PostXmlRpcReturnSimplifiedResult(TempDirectory, _
                                                                           "customer_address_info", Template.Url, XmlRpc.Request("multiCall", _
                                                                            SessionToken, ApiCalls_GetAddressInfo.ToArray), WriteLog)
                    WebShoppingCartSync.WriteText(TempDirectory, "customer_address_info.xml", ResponseText)
                End If
            End If
            ' Merges the customer, address list and address info files written above into
            ' customer_info_merged.xml, which the customer import XSLT then reads.
            State.Transform(Session.Application.Configuration.GetACCTivatePath, "ImportMagentoMergeCustomers.xslt", "customer_info.xml", "customer_info_merged.xml") 'This was implied in to consolidated into one customer call.
            '-----
            If CustomersOutFilename <> "" Then State.Transform(Session.Application.Configuration.GetACCTivatePath, ImportCustomersXslt, "customer_info_merged.xml", CustomersOutFilename)
        End If
    End Sub

    ''' <summary>
    ''' Reads each order's current status and sends sales_order.addComment with the target status
    ''' only for orders whose status differs. Both stages go in batches of 50. The prefixes label
    ''' the temp files of each stage.
    ''' </summary>
    Private Sub ChangeOrderStatuses(ByVal SessionToken As String, ByVal OrderStatuses As List(Of MagentoOrderStatus), _
                                    ByVal OrderInfoPrefix As String, ByVal StatusUpdatePrefix As String)
        Dim ApiCalls_GetOrders As New ArrayList
        Dim ApiCalls_SetOrderStatuses As New ArrayList
        Dim OrderNumberToStatusMap As New Dictionary(Of String, String)
        '-----
        For Each OrderStatus As MagentoOrderStatus In OrderStatuses
            ApiCalls_GetOrders.Add(New Object() {"order.info", OrderStatus.WebOrderNumber})
            ' When an order number appears more than once, the first status listed wins. An
            ' order.info call is still queued for every entry.
            If Not OrderNumberToStatusMap.ContainsKey(OrderStatus.WebOrderNumber) Then
                OrderNumberToStatusMap.Add(OrderStatus.WebOrderNumber, OrderStatus.Status)
            End If
        Next
        '-----
        Dim Count As Integer = 1
        Do While ApiCalls_GetOrders.Count > 0
            Dim List As ArrayList = Grab(ApiCalls_GetOrders, 50)
            Dim Result As String = DoMultiCall(SessionToken, OrderInfoPrefix & Count, List.ToArray)
            Count += 1
            If Result <> "" Then
                Dim doc As XPathDocument = XmlRpc.NewXPathDocument(Result, , True)
                Dim nav As XPathNavigator = doc.CreateNavigator
                Dim iter As XPathNodeIterator = nav.Select("/array/value")
                Do While iter.MoveNext
                    Dim OrderNumber As String = GetXPathValue(iter.Current, "increment_id")
                    Dim CurrentStatus As String = GetXPathValue(iter.Current, "status")
                    ' Replies are matched by increment_id. For example, an order currently
                    ' "processing" with target "complete" gets a comment call, while one already
                    ' "complete" is skipped.
                    If OrderNumber <> "" AndAlso CurrentStatus <> OrderNumberToStatusMap(OrderNumber) Then
                        ApiCalls_SetOrderStatuses.Add(New Object() {"sales_order.addComment", New Object() {OrderNumber, OrderNumberToStatusMap(OrderNumber)}})
                    End If
                Loop
            End If
        Loop
        '-----
        Count = 1
        Do While ApiCalls_SetOrderStatuses.Count > 0
            Dim List As ArrayList = Grab(ApiCalls_SetOrderStatuses, 50)
            Dim Result As String = DoMultiCall(SessionToken, StatusUpdatePrefix & Count, List.ToArray)
            Count += 1
        Loop
    End Sub

    ''' <summary>
    ''' Turns each local order into a target Magento status and hands the list to
    ''' ChangeOrderStatuses.
    ''' </summary>
    Public Sub UploadOrderStatusChanges( _
        ByVal StatusChanges As _
        OrderStatusChanges _
        ) Implements _
        IUploadOrderStatusChanges. _
        UploadOrderStatusChanges
        Dim SessionToken As String = DoLogin()
        Dim OrderStatuses As New List(Of MagentoOrderStatus)
        For Each orderRow As DataRow In StatusChanges.Orders.Rows
            Dim acctivateStatus As String = CStr2(orderRow("OrderStatus"))
            Dim status As String
            ' The checks are made in this order of priority: status X means canceled, then the
            ' Completed flag means complete, then any credit status means holded, and otherwise
            ' processing. A canceled order that is also completed is therefore sent as canceled.
            If acctivateStatus = "X" Then
                status = "canceled" 'canceled
            ElseIf FalseIfNull(orderRow("Completed")) Then
                status = "complete" 'complete
            ElseIf CStr2(orderRow("CreditStatus")) <> "" Then
                'kept as "holded" instead of "on_hold" to maintain backwards compatibility with export jobs setup to
                'that Magento status.
                status = "holded"
            Else
                status = "processing" 'processing
            End If
            OrderStatuses.Add(New MagentoOrderStatus(CStr2(orderRow("WebOrderNumber")), status))
        Next
        ChangeOrderStatuses(SessionToken, OrderStatuses, "export_status_order_info_", "export_status_changes_")
    End Sub

    ''' <summary>
    ''' Builds the Carrier code list, which UploadShipments also uses when carrier export is on. It
    ''' asks Magento for the carriers of the order named in Source/LastOrder, then adds a fixed set
    ''' of standard carrier codes.
    ''' </summary>
    Public Function DownloadCodes() As System.Collections.Generic.List(Of Code) Implements IDownloadCodes.DownloadCodes
        Dim values As New List(Of Code)
        Dim SessionToken As String = DoLogin()
        '-----
        Dim OrderNumber As String = Template.GetOption("Source", "LastOrder")
        ' getCarriers needs an order number. With no LastOrder set, only the fixed codes below are
        ' returned.
        If OrderNumber <> "" Then
            '-----
            Dim Result As String = ""
            Try
                Result = DoCall(SessionToken, "import_carriers", _
                                "sales_order_shipment.getCarriers", New Object() {OrderNumber})
            Catch ex As ACCTivateException
                ' A missing order is allowed and just leaves Result empty. Any other fault is
                ' thrown again.
                If Not ex.Message.Contains("faultString = Requested order not exists.") Then Throw
            End Try
            '-----
            If Result <> "" Then
                Dim S As New XPathParser(Result)
                Dim Iter As XPathNodeIterator = S.Select("/*")
                ' Each child element of the reply becomes a code, with the element name as the
                ' carrier code and its text as the description.
                Do While Iter.MoveNext
                    Dim Nav As XPathNavigator = Iter.Current.CreateNavigator
                    values.Add(New Code("Carrier", "", Nav.Name, Nav.Value))
                Loop
            End If
        End If
        '-----
        Code.Add(values, "Carrier", "", "custom", "Custom")
        Code.Add(values, "Carrier", "", "dhl", "DHL")
        Code.Add(values, "Carrier", "", "fedex", "Federal Express")
        Code.Add(values, "Carrier", "", "ups", "United Parcel Service")
        Code.Add(values, "Carrier", "", "usps", "United States Postal Service")
        Code.Add(values, "Carrier", "", "dhlint", "DHL")
        Return values
    End Function
End Class

End Namespace
