' Exchanges data with a web store over HTTP. Inventory levels and shipment tracking are posted as
' XML import documents, and single orders or customers are fetched through the store's generic
' query API, with the raw XML reply saved to the temp directory. Every request builds its query
' string from the template's URL, username and password. A ReturnResult Success value of "False"
' becomes an ACCTivateException carrying the server's message. All requests go through the XmlRpc
' helper created in the constructor, and Cancel forwards to it.
Imports System.Globalization
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate.DataExchange
    Public Class VolusionConnector

        Inherits ShoppingCartConnector

        Implements IDownloadOrder, IDownloadCustomer, IUploadInventory, IUploadShipments

        ''' <summary>
        ''' The XmlRpc helper is created here because every upload, download and Cancel call uses
        ''' it.
        ''' </summary>
        Public Sub New(ByVal State As ConnectorState)
            MyBase.New(State)
            XmlRpc = New XmlRpc()
        End Sub

        ''' <summary>
        ''' Cancel only forwards to the XmlRpc helper; the connector keeps no other request state of
        ''' its own.
        ''' </summary>
        Public Overrides Sub Cancel()
            XmlRpc.Cancel()
        End Sub

        Public Overrides ReadOnly Property WebStoreType As String
            Get
                Return "Volusion"
            End Get
        End Property

        ''' <summary>
        ''' The SKU is trimmed first. It is rejected if it contains a slash, backslash, ?, :, *,
        ''' "--" or one of the dash-word tokens. It is also rejected if it starts with "0" or a
        ''' reserved prefix (DSC, GFT, SETUP, MEMBERSHIP, DONATION, followed by -, . or _). For
        ''' example, "0123" and "GFT_10" fail while "ABC-1" passes. The prefix check is
        ''' case-sensitive, so "dsc-1" passes.
        ''' </summary>
        Protected Shared Function IsValidSKU(ByVal SKU As String) As Boolean
            Dim InvalidSKUCharacters As String() = New String() { _
                    "/", "\", "?", ":", "*", "--", "-fslash-", "-bslash-", "-qmark-", "-colon-", "-asterisk-"}
            Dim InvalidSKUStartCharacters As String() = New String() { _
                    "0", "DSC-", "GFT-", "SETUP-", "MEMBERSHIP-", "DONATION-", "DSC.", "GFT.", "SETUP.", "MEMBERSHIP.", "DONATION.", "DSC_", "GFT_", "SETUP_", "MEMBERSHIP_", "DONATION_"}
            SKU = Trim(SKU)
            ' Exactly "0" must return early; otherwise the "0" start rule below would reject it.
            If SKU = "0" Then
                Return True
            End If
            For Each s In InvalidSKUCharacters
                If InStr(SKU, s) >= 1 Then
                    Return False
                End If
            Next
            For Each s In InvalidSKUStartCharacters
                If SKU.StartsWith(s, StringComparison.InvariantCulture) Then
                    Return False
                End If
            Next
            Return True
        End Function

        Public Sub UploadInventory(ByVal ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
            Dim StringBuilder As New StringBuilder()
            StringBuilder.Append("<?xml version=""1.0"" encoding=""utf-8"" ?>")
            StringBuilder.Append("<xmldata>")
            Dim NumItems As Integer
            ' Rows whose SKU fails IsValidSKU are skipped silently, and NumItems counts only the
            ' Products elements actually written.
            For Each DataRow As DataRow In ProductAvailability.Rows
                If IsValidSKU(CStr2(DataRow("SKU"))) Then
                    StringBuilder.Append("<Products>")
                    StringBuilder.Append("<ProductCode>" & EscapeHTML(DataRow("SKU")) & "</ProductCode>")
                    ' Quantities are floored before upload, so 4.7 is sent as 4 and -0.5 as -1.
                    StringBuilder.Append("<StockStatus>" & Math.Floor(DataRow("Quantity")) & "</StockStatus>")
                    StringBuilder.Append("</Products>")
                    NumItems += 1
                End If
            Next
            StringBuilder.Append("</xmldata>")
            ' If every row was filtered out, no request is sent at all.
            If (NumItems > 0) Then
                Dim Action As String = Template.Url & _
                                       "?Login=" & EscapeURL(Template.Username) & _
                                       "&EncryptedPassword=" & EscapeURL(Template.Password) & _
                                       "&Import=Insert"
                Dim Response As XPathNavigator = Me.XmlRpc.PostRequestReturnXml( _
                        Action, StringBuilder.ToString(), TempDirectory, "inventory", Template.WriteLog, "text/xml", False)
                ' Only an explicit "False" counts as failure; a missing Success node or any other
                ' value is treated as success.
                If (GetXPathValue(Response, "/ReturnResult/Success") = "False") Then
                    Throw New ACCTivateException("Could not export inventory.  Server returned error: " & GetXPathValue(Response, "/ReturnResult/Message"))
                End If
            End If
        End Sub

        Public Sub UploadShipments( _
                ByVal ACCTivateTrackingNumbers As TrackingNumbers) _
                Implements IUploadShipments.UploadShipments
            Dim StringBuilder As New StringBuilder()
            Dim OutputNodeIterator As XPathNodeIterator
            ' Both options fall back to False, so carrier and shipping-service elements are
            ' omitted unless the template turns them on.
            Dim IncludeCarrier As Boolean = CBoolean(Template.GetOption("Shipment", "Carrier"), False)
            Dim IncludeShippingService As Boolean = CBoolean(Template.GetOption("Shipment", "CarrierService"), False)

            StringBuilder.Append("<?xml version=""1.0"" encoding=""utf-8"" ?>")
            StringBuilder.Append("<xmldata>")
            ' Each order row produces one TrackingNumbers element, in row order. The response
            ' check below relies on this order.
            For Each DataRow As DataRow In ACCTivateTrackingNumbers.Orders.Rows
                StringBuilder.Append("<TrackingNumbers>")
                ' Appending "" turns a DBNull carrier into an empty string, so a null carrier is
                ' left out instead of failing the concatenation.
                If IncludeCarrier AndAlso DataRow("Carrier") & "" <> "" Then
                    StringBuilder.Append("<Gateway>" & EscapeHTML(DataRow("Carrier") & "") & "</Gateway>")
                End If
                StringBuilder.Append("<OrderID>" & EscapeHTML(DataRow("WebOrderNumber")) & "</OrderID>")
                If Not IsDBNull(DataRow("ShipmentDate")) Then
                    StringBuilder.Append("<ShipDate>" & EscapeHTML(CDate(DataRow("ShipmentDate")).ToString(DateTimeFormat, CultureInfo)) & "</ShipDate>")
                End If
                ' The order is only marked shipped when a tracking number exists. The
                ' TrackingNumber element itself is always written, possibly empty.
                If (DataRow("TrackingNumber") & "" <> "") Then
                    StringBuilder.Append("<MarkOrderShipped>true</MarkOrderShipped>")
                End If

                If IncludeShippingService AndAlso DataRow("CarrierService") & "" <> "" Then
                    StringBuilder.Append("<ShippingMethodID>" & EscapeHTML(DataRow("CarrierService") & "") & "</ShippingMethodID>")
                End If
                ' Tracking numbers are cut to 30 characters, so a 34-character number loses its
                ' last 4 characters.
                StringBuilder.Append("<TrackingNumber>" & EscapeHTML(Left(DataRow("TrackingNumber") & "", 30)) & "</TrackingNumber>")
                StringBuilder.Append("</TrackingNumbers>")
            Next
            StringBuilder.Append("</xmldata>")
            Dim Action As String = Template.Url & _
                                   "?Login=" & EscapeURL(Template.Username) & _
                                   "&EncryptedPassword=" & EscapeURL(Template.Password) & _
                                   "&Import=Insert"
            Dim Response As XPathNavigator = Me.XmlRpc.PostRequestReturnXml( _
                    Action, StringBuilder.ToString, TempDirectory, "shipments", Template.WriteLog, "text/xml", False)
            ' A whole-request failure throws here, before any per-shipment results are examined.
            If (GetXPathValue(Response, "/ReturnResult/Success") = "False") Then
                Throw New ACCTivateException("Could not export tracking numbers: " & GetXPathValue(Response, "/ReturnResult/Message"))
            End If
            ' The request XML is parsed again so that each sent TrackingNumbers element can be
            ' paired with the response element at the same position.
            Dim InputDocument As XPathDocument = ACCTivate.XmlRpc.NewXPathDocument(StringBuilder.ToString, False, True)
            Dim InputNavigator As XPathNavigator = InputDocument.CreateNavigator()
            Dim InputNodeIterator As XPathNodeIterator = InputNavigator.Select("/xmldata/TrackingNumbers")
            OutputNodeIterator = Response.Select("/Volusion_API/TrackingNumbers")
            ' The two iterators advance together, and the loop ends when either list runs out. A
            ' response with fewer entries than the request leaves the later shipments unchecked.
            While OutputNodeIterator.MoveNext And InputNodeIterator.MoveNext
                If GetXPathValue(OutputNodeIterator.Current, "Success") = "False" Then
                    ' A per-shipment rejection is only logged as a warning with the order and
                    ' tracking number, so the other shipments in the batch still count as
                    ' exported.
                    Me.Log.LogNote("Cannot export shipment '" & GetXPathValue(InputNodeIterator.Current, "TrackingNumber") & "' for order '" & GetXPathValue(InputNodeIterator.Current, "OrderID") & "'.  Reason returned by webservice: " & GetXPathValue(OutputNodeIterator.Current, "Message"), Log.EntryType.WarningNote, False, Nothing, False)
                End If
            End While
        End Sub

        Public Sub DownloadOrder(ByVal OrderNumber As String, ByVal OutBasename As String) Implements IDownloadOrder.DownloadOrder
            ' Selects all columns of the order whose o.OrderID matches; the order number is
            ' URL-escaped.
            Dim Action As String = Template.Url & _
                                   "?Login=" & EscapeURL(Template.Username) & _
                                   "&EncryptedPassword=" & EscapeURL(Template.Password) & _
                                   "&API_Name=Generic\Orders&SELECT_Columns=*" & _
                                   "&WHERE_Column=o.OrderID" & "&WHERE_Value=" & EscapeURL(OrderNumber)
            ' The reply is kept as a string so it can be parsed for the status check and also
            ' written to disk unchanged.
            Dim APIResponse As String = Me.XmlRpc.GetRequestReturnString( _
                    Action, TempDirectory, OutBasename, Template.WriteLog)
            Dim ResponseDOM As XmlDocument
            ResponseDOM = ACCTivate.XmlRpc.NewXmlDocument(APIResponse)
            Dim Response As XPathNavigator = ResponseDOM.CreateNavigator()
            If GetXPathValue(Response, "/ReturnResult/Success") = "False" Then
                Throw New ACCTivateException("Could not download order.  Server returned error: " & GetXPathValue(Response, "/ReturnResult/Message"))
            End If
            ' The file is written only after the success check passes, so a failed download leaves
            ' no OutBasename.xml behind.
            WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", APIResponse)
        End Sub

        Public Sub DownloadCustomer(ByVal CustomerID As String, ByVal OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
            ' Same query form as DownloadOrder, but against the customers API and filtered on
            ' CustomerID.
            Dim Action As String = Template.Url & _
                                   "?Login=" & EscapeURL(Template.Username) & _
                                   "&EncryptedPassword=" & EscapeURL(Template.Password) & _
                                   "&API_Name=Generic\Customers&SELECT_Columns=*" & _
                                   "&WHERE_Column=CustomerID" & _
                                   "&WHERE_Value=" & EscapeURL(CustomerID)
            Dim APIResponse As String = Me.XmlRpc.GetRequestReturnString( _
                    Action, TempDirectory, OutBasename, Template.WriteLog)
            Dim ResponseDOM As XmlDocument
            ResponseDOM = ACCTivate.XmlRpc.NewXmlDocument(APIResponse)
            Dim Response As XPathNavigator = ResponseDOM.CreateNavigator()
            If GetXPathValue(Response, "/ReturnResult/Success") = "False" Then
                ' When the ID contains a comma, space or hyphen (for example "12, 15"), a hint
                ' about the WebCustomerID column mapping is put before the server's message.
                Throw New ACCTivateException("Could not download customer.  " & If(InStr(CustomerID, ",") > 0 OrElse InStr(CustomerID, " ") > 0 OrElse InStr(CustomerID, "-") > 0, "Invalid WebCustomerID '" & CustomerID & "'.  Double-check that WebCustomerID is mapped to the right column in the Order Header.  ", "") & "Server returned error: " & GetXPathValue(Response, "/ReturnResult/Message"))
            End If
            WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", APIResponse)
        End Sub
    End Class
End Namespace
