' Pushes stock levels, shipments with tracking numbers and order status changes to the Magento
' REST API, and supplies the connector's date format and card-number decryption. Each upload loops
' over rows, sends a request, checks the reply with CheckForErrors and writes it to a numbered
' file via the connector state. UploadShipments first reads an order's existing shipments. It then
' either adds a missing tracking number to a matching shipment, or creates a new shipment and
' saves the returned ID to tbShipmentPack so a later run treats it as existing.
Imports System.Text

Namespace ACCTivateApp.ACCTivate.DataExchange
	Partial Public Class MagentoV2Connector

		''' <summary>
		''' Math.Floor rounds toward negative infinity, so 3.7 becomes 3 and -0.5 becomes -1.
		''' </summary>
		Private Shared Function RoundQuantity(Quantity As Object) As Decimal
			Return Math.Floor(CDec2(Quantity))
		End Function

		Private Shared Function QuantityToString(Quantity As Object) As String
			Return RoundQuantity(Quantity).ToString("F0")
		End Function

		Public Sub UploadInventory(ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
			Dim Line As Integer

			Line = 1
			For Each Quantity As Object In ProductAvailability.Rows
				Dim Body As String

				Try
					Dim Response As String
					Dim Parser As JsonParser
					' A quantity of 12.9 produces {"stockItem":{"qty":12}}; the doubled braces are
					' literal braces in the interpolated string.
					Body = $"{{""stockItem"":{{""qty"":{QuantityToString(Quantity!Quantity)}}}}}"

					Response = m_XmlRpc.PutRequestReturnString(Url($"rest/V1/products/{EscapeURL(Quantity!SKU & "")}/stockItems/1"), Body, m_State, $"export-inventory-{Line}", "application/json", AdditionalHeaders, Username, Password, False, 0)
					Parser = New JsonParser(Response)
					CheckForErrors(Parser)
					m_State.WriteFile($"export-inventory-{Line}.xml", Parser.PrettyPrint)
				Catch ex As ACCTivateHttpRequestException
					' A 404 for one SKU is swallowed and the loop moves on, while any other HTTP
					' status stops the whole upload.
					If ex.StatusCode = 404 Then
						'If this error is returned, just continue processing records.
					Else
						Throw
					End If
				End Try

				' Line advances even after a skipped 404, so each file number matches the row's
				' position in the table.
				Line += 1
			Next
		End Sub

		Public Sub UploadShipments(TrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
			Dim OrderFilters As List(Of String)
			Dim Filter As FilterOperator
			Dim Orders As DataView
			Dim Packages As DataView
			Dim Line As Integer
			Dim PackageLine As Integer
			Dim TrackingNumberLine As Integer

			TrackingNumbers.HideShipmentsWithEmptyPackages(m_State)

			OrderFilters = UniqueValues(Of String)(TrackingNumbers.Orders.DefaultView, "WebOrderNumber")
			' Both views are sorted by WebOrderNumber because FindRow and FindDataRows search on
			' the sort key.
			Orders = New DataView(TrackingNumbers.Orders, "", "WebOrderNumber", DataViewRowState.CurrentRows)
			Packages = New DataView(TrackingNumbers.Packages, "", "WebOrderNumber", DataViewRowState.CurrentRows)
			Line = 1
			PackageLine = 1
			TrackingNumberLine = 1

			For Each WebOrderNumber As String In OrderFilters
				Dim Response As String
				Dim Parser As JsonParser
				Dim OrderFilter As String

				Dim OrderRow As DataRow = Orders.FindRow(WebOrderNumber)
				Dim WebOrderID As String = CStr2(OrderRow!WebOrderID)
				' Orders that have no Magento order ID yet are skipped entirely, with no request
				' sent.
				If WebOrderID = "" Then
					Continue For
				End If

				' The shipment listing is filtered on order_id, so the reply holds only this
				' order's shipments, and later matching searches only those.
				Filter = New ComparisonOperator("order_id", "=", WebOrderID)
				OrderFilter = MagentoV2RestFilters.ToMagentoFilter(Filter)

				Dim QueryString As String = OrderFilter
				If Left(QueryString, 1) = "&" Then
					QueryString = $"?{Mid(QueryString, 2)}"
				End If

				Dim Url1 As String = $"{Url}{If(Right(Url, 1) <> "/", "/", "")}rest/V1/shipments{QueryString}"
				Response = m_XmlRpc.GetRequestReturnString(Url1, m_State, $"export-shipments-get-shipments-{Line}", AdditionalHeaders, Username, Password, False, 0)
				Parser = New JsonParser(Response)
				CheckForErrors(Parser)
				' The order's WebOrderID is read again as a number, passed -1 as its fallback; it
				' becomes the order_id and the path segment in the requests below.
				Dim ShipmentID As Long = CLng2(Orders.FindRow(WebOrderNumber)!WebOrderID, -1)

				m_State.WriteFile($"export-shipments-get-shipments-{Line}.xml", Parser.PrettyPrint)
				Line = Line + 1

				If ShipmentID <> -1 Then
					Dim PackageRows As DataRow() = Packages.FindDataRows(WebOrderNumber)
					If PackageRows IsNot Nothing Then
						For Each PackageRow As DataRow In PackageRows
							' Packages with no web order lines are skipped, since there would be
							' nothing to put in a shipment.
							If TrackingNumbers.WebOrderLineCount(PackageRow) <= 0 Then
								Continue For
							End If

							Dim GUIDShipmentPack As Guid = PackageRow!GUIDShipmentPack
							Dim ShipmentFound As Boolean = False
							Dim ShipmentNode As Xml.XPath.XPathNavigator = Nothing
							Dim WebPackageID As String = CStr2(PackageRow!WebPackageID)
							' A package counts as already shipped only if its stored WebPackageID
							' equals some shipment's entity_id, compared without regard to case.
							If WebPackageID <> "" Then
								Dim Items As Xml.XPath.XPathNodeIterator = Parser.Select("/root/items/item")
								While Items.MoveNext
									Dim ItemWebPackageID As String = Parser.GetXPathValue(Items.Current, "entity_id")
									If String.Equals(ItemWebPackageID, WebPackageID, StringComparison.InvariantCultureIgnoreCase) Then
										ShipmentFound = True
										ShipmentNode = Items.Current
										Exit While
									End If
								End While
							End If

							If ShipmentFound Then
								'This shipment exists.
								Dim TrackingNumber As String = CStr2(PackageRow!TrackingNumber)
								Dim Carrier As String = CStr2(PackageRow!Carrier)
								Dim CarrierDescription As String = CStr2(PackageRow!CarrierDescription)

								'Look to see if this tracking number exists.
								Dim TrackFound As Boolean = False
								If ShipmentFound Then
									' Only the tracks of the matched shipment are searched, so the
									' same number on another shipment does not count as found.
									Dim Tracks As Xml.XPath.XPathNodeIterator = Parser.Select(ShipmentNode, "tracks/item")
									While Tracks.MoveNext
										Dim WebTrackingNumber As String = Parser.GetXPathValue(Tracks.Current, "tracking_number")
										If String.Equals(WebTrackingNumber, TrackingNumber, StringComparison.InvariantCultureIgnoreCase) Then
											TrackFound = True
											Exit While
										End If
									End While
								End If

								' Sends the tracking number, carrier description as title and
								' carrier code to shipment/track, tied to the matched shipment's
								' entity_id.
								If Not TrackFound Then
									'This tracking number doesn't exist.  Add the tracking number to the shipment.
									Dim Body As String = $"{{ ""order_id"": {ShipmentID}, ""entity_id"": {WebPackageID}, ""track_number"": {JsonParser.ToJson(TrackingNumber)}, ""title"": {JsonParser.ToJson(CarrierDescription)}, ""carrier_code"": {JsonParser.ToJson(Carrier)} }}"

									Url1 = $"{Url}{If(Right(Url, 1) <> "/", "/", "")}rest/V1/shipment/track"
									Response = m_XmlRpc.PostRequestReturnString(Url1, Body.ToString, m_State, $"export-shipments-add-tracking-number-{TrackingNumberLine}", "application/json", AdditionalHeaders, Username, Password, False, 0)
									Dim ReplyParser As JsonParser = New JsonParser(Response)
									CheckForErrors(ReplyParser)
									m_State.WriteFile($"export-shipments-add-tracking-number-{TrackingNumberLine}.xml", ReplyParser.PrettyPrint)
									TrackingNumberLine = TrackingNumberLine + 1
								End If
							Else
								'This package does not exist.  Add the packages and tracking number to the order.
								Dim Body As New StringBuilder
								Body.Append("{ ""items"": [")

								' Lines without a WebOrderLineID are left out, and First keeps
								' commas between entries only. If every line is left out, the
								' items array is empty.
								Dim Items As DataRowView() = TrackingNumbers.FindItemsByPackage(PackageRow)
								Dim First As Boolean = True
								If Items IsNot Nothing Then
									For Each ItemRow As DataRowView In Items
										If CStr2(ItemRow!WebOrderLineID) <> "" Then
											If Not First Then
												Body.Append(",")
											End If
											First = False
											Body.Append(" { ""order_item_id"": ")
											Body.Append(JsonParser.ToJson(CLng2(ItemRow!WebOrderLineID, 0)))
											Body.Append(", ""qty"": ")
											Body.Append(JsonParser.ToJson(ItemRow!Quantity))
											Body.Append(" }")
										End If
									Next
								End If

								' Creating the shipment sends the package's tracking number in the
								' same request, so no separate track call is needed afterward.
								Body.Append(" ], ""notify"": true, ""appendComment"": false, ""tracks"": [")
								Body.Append(" { ""track_number"": ")
								Body.Append(JsonParser.ToJson(CStr2(PackageRow!TrackingNumber)))
								Body.Append(", ""title"": ")
								Body.Append(JsonParser.ToJson(CStr2(PackageRow!CarrierDescription)))
								Body.Append(", ""carrier_code"": ")
								Body.Append(JsonParser.ToJson(CStr2(PackageRow!Carrier)))
								Body.Append(" }")
								Body.Append(" ] }")

								Url1 = $"{Url}{If(Right(Url, 1) <> "/", "/", "")}rest/V1/order/{ShipmentID}/ship"
								Response = m_XmlRpc.PostRequestReturnString(Url1, Body.ToString, m_State, $"export-shipments-create-shipment-{PackageLine}", "application/json", AdditionalHeaders, Username, Password, True, 0)
								Dim ReplyParser As JsonParser = New JsonParser(Response)
								' Passing False logs a warning instead of throwing, so one
								' rejected shipment does not stop the remaining packages and
								' orders.
								Dim HasErrors As Boolean = CheckForErrors(ReplyParser, False)

								m_State.WriteFile($"export-shipments-create-shipment-{PackageLine}.xml", ReplyParser.PrettyPrint)
								PackageLine = PackageLine + 1
								If Not HasErrors Then
									' The reply's root value is taken as the new shipment's ID.
									' Storing it lets the next run match this package and only add
									' tracking numbers.
									WebPackageID = ReplyParser.GetValue("/root")
									If WebPackageID <> "" Then
										'Update the tracking number package with the WebPackageID.
										SetWebPackageID(GUIDShipmentPack, WebPackageID)
									End If
								End If
							End If
						Next
					End If
				End If
			Next
		End Sub

		''' <summary>
		''' Saves the shipment ID for one package row, keyed by GUIDShipmentPack, through the
		''' session's connections.
		''' </summary>
		Private Sub SetWebPackageID(GUIDShipmentPack As Guid, WebPackageID As String)
			Dim CommandText As String
			Dim Command As SqlClient.SqlCommand

			CommandText = "UPDATE tbShipmentPack SET WebPackageID = @WebPackageID WHERE GUIDShipmentPack = @GUIDShipmentPack"
			Command = New SqlClient.SqlCommand(CommandText)
			Command.Parameters.Add("@WebPackageID", SqlDbType.VarChar).Value = WebPackageID
			Command.Parameters.Add("@GUIDShipmentPack", SqlDbType.UniqueIdentifier).Value = GUIDShipmentPack

			m_State.Session.Connections.ExecuteADODotNetCommand(Command)
		End Sub

		Public Sub UploadOrderStatusChanges(StatusChanges As OrderStatusChanges) Implements IUploadOrderStatusChanges.UploadOrderStatusChanges
			Dim Line As Integer

			Line = 1
			For Each Row As DataRow In StatusChanges.Orders.Rows
				Dim NewStatus As String
				' Checks run in priority order: cancelled beats completed, which beats any credit
				' status, and anything else is processing.
				If CStr2(Row!OrderStatus) = "X" Then
					NewStatus = "canceled"
				ElseIf FalseIfNull(Row!Completed) Then
					NewStatus = "complete"
				ElseIf CStr2(Row!CreditStatus) <> "" Then
					NewStatus = "holded"
				Else
					NewStatus = "processing"
				End If
				Dim WebOrderID As String = CStr2(Row!WebOrderID)

				Dim Parser As JsonParser
				Dim Url1 As String = Url($"rest/V1/orders/{EscapeURL(WebOrderID)}")

				Dim Response As String = m_XmlRpc.GetRequestReturnString(Url1, m_State, $"export-order-query-status-{Line}", AdditionalHeaders, Username, Password, False, 0)

				Parser = New JsonParser(Response)
				CheckForErrors(Parser)
				Dim CurrentStatus As String = Parser.GetValue("/root/status")
				' The status comment is posted only when Magento's current status differs, so
				' rerunning with unchanged data sends no updates.
				If CurrentStatus <> NewStatus Then
					Dim Body As String = $"{{ ""statusHistory"": {{ ""status"": {JsonParser.ToJson(NewStatus)} }} }}"

					Response = m_XmlRpc.PostRequestReturnString(Url($"rest/V1/orders/{EscapeURL(WebOrderID)}/comments"), Body, m_State, $"export-order-status-change-{Line}", "application/json", AdditionalHeaders, Username, Password, False, 0)
					Parser = New JsonParser(Response)
					CheckForErrors(Parser)
					m_State.WriteFile($"export-order-status-change-{Line}.xml", Parser.PrettyPrint)
				End If
				Line = Line + 1
			Next
		End Sub

		Public Function DecryptCCNumber(Key As String, Value As String) As String Implements IDecryptCCNumbers.DecryptCCNumber
			Return m_CCDecryptor.DecryptCCNumber(Key, Value)
		End Function

		''' <summary>
		''' Dates are converted to UTC before formatting, and a missing value becomes an empty
		''' string.
		''' </summary>
		Public Overrides Function FormatDate(Value As DateTime?) As String
			If Value Is Nothing Then
				Return String.Empty
			Else
				Dim Value2 As DateTime = Value.Value.ToUniversalTime
				Return Value2.ToString(DateTimeFormat, System.Globalization.CultureInfo.InvariantCulture)
			End If
		End Function

		Public Overrides Function TryParseDate(Value As String, ByRef Result As DateTime) As Boolean
			Dim Found As Boolean

			' Text in DateTimeFormat is read as UTC; anything else falls back to the base class
			' parser.
			Found = DateTime.TryParseExact(Value, DateTimeFormat, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeUniversal, Result)
			If Not Found Then
				Found = MyBase.TryParseDate(Value, Result)
			End If
			Return Found
		End Function

		Public Overrides ReadOnly Property CultureInfo As System.Globalization.CultureInfo
			Get
				Return System.Globalization.CultureInfo.InvariantCulture
			End Get
		End Property

		Public Overrides ReadOnly Property DateTimeFormat As String
			Get
				Return "yyyy'-'MM'-'dd' 'HH':'mm':'ss"
			End Get
		End Property

	End Class
End Namespace
