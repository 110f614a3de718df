' Connects ACCTivate to an AspDotNetStorefront store through the store's import web service. Every
' exchange is an AspDotNetStorefrontImport XML document sent by Go, which blocks on MonitorObject
' until the asynchronous call completes or Cancel pulses it. UploadInventory first reads the
' store's product and variant IDs through QuerySQL, matches them to ACCTivate rows by SKU and then
' sends inventory updates, while UploadShipments sends one Orders update per tracking number.
' Download fetches orders, turns XML that comes back as text into real elements, requests each
' distinct customer, and writes temp files that State.Transform converts into ACCTivate import
' files. Completed, Canceled and AsyncResult are shared between Go, the completion handler and
' Cancel, so calls to Go on one instance must not overlap.
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports ACCTivateApp.ACCTivate.AspDotNetStorefront

Namespace ACCTivateApp.ACCTivate.DataExchange
	Public Class AspDotNetStorefrontConnector
		Inherits ShoppingCartConnector
		Implements IGenericDownload
		Implements IUploadInventory
		Implements IUploadShipments

		''' <summary>
		''' Matches any XML declaration, whatever its attributes; Download strips these from
		''' embedded documents before inserting them as element content, where a declaration is not
		''' allowed.
		''' </summary>
		Private Shared ReadOnly XmlDeclarationExp As Regex = New Regex("<[?]xml[^>]*[?]>")
		''' <summary>
		''' Set by the completion handler and reset by Go before each call; Go's wait loop tests it
		''' under the lock, so a pulse that arrives before Wait starts is not missed.
		''' </summary>
		Private Completed As Boolean
		Private Canceled As Boolean
		''' <summary>
		''' Holds the finished call's event arguments until Go reads Result; Go clears it in its
		''' Finally block.
		''' </summary>
		Private AsyncResult As DoItUsernamePwdCompletedEventArgs

		''' <summary>Cancels the current operation.</summary>
		Public Overrides Sub Cancel()
			' The flag is set before pulsing so that the woken wait loop in Go sees Canceled and
			' exits instead of waiting again.
			Canceled = True
			SyncLock MonitorObject
				Threading.Monitor.Pulse(MonitorObject)
			End SyncLock
		End Sub

		Public Overrides ReadOnly Property WebStoreType() As String
			Get
				Return "AspDotNetStorefront"
			End Get
		End Property

		Public Sub New(ByVal State As ConnectorState)
			MyBase.New(State)
			' A new String instance rather than a literal, because literals are interned and
			' locking on one could contend with unrelated code that locks the same text.
			MonitorObject = New String(" "c, 1)
		End Sub

		''' <summary>
		''' Runs when the asynchronous web service call finishes; it records the result and wakes
		''' the thread blocked in Go.
		''' </summary>
		Private Sub DoItUsernamePwdCompleted(ByVal Sender As Object, ByVal e As DoItUsernamePwdCompletedEventArgs)
			Completed = True
			AsyncResult = e
			SyncLock MonitorObject
				Threading.Monitor.Pulse(MonitorObject)
			End SyncLock
		End Sub


#Region "IUploadInventory Members"

		''' <summary>
		''' Adds StorefrontProductID and StorefrontVariantID columns to the caller's table, so the
		''' table must not already have them or Columns.Add throws; the table also needs SKU,
		''' Available and Quantity columns.
		''' </summary>
		Public Sub UploadInventory(ByVal ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory

			Dim Sql As String
			Dim DoWriteLog As Boolean = Common.CBoolean(Template.GetOption("Development", "VerboseLogging"), False, False)
			Dim XmlResponse As String

			Dim ProductVariantSkuLookup As New StringBuilder
			Dim Request As New StringBuilder
			Dim ProductVariantSkuTable As DataTable
			Dim XpathDocument As XPathDocument
			Dim XPathNavigator As XPathNavigator
			Dim XPathIterator As XPathNodeIterator
			Dim Row As DataRow

			' Get mapping between storefront SKU and storefront product ID and variant ID
			Sql = "SELECT [Product].ProductID, [Product].SKU, [Variant].VariantID, [Variant].SKUSuffix FROM Product [Product] LEFT OUTER JOIN ProductVariant [Variant] ON [Variant].ProductID = [Product].ProductID"

			' Query product variant information from ASPDNSF
			XmlResponse = Me.QuerySQL(Sql, "export_product_variant_sku", DoWriteLog)

			' Setup ProductVariantSkuTable
			ProductVariantSkuTable = New DataTable
			ProductVariantSkuTable.Columns.Add("ProductID", GetType(System.Int32))
			ProductVariantSkuTable.Columns.Add("VariantID", GetType(System.Int32))
			ProductVariantSkuTable.Columns.Add("SKU", GetType(System.String))

			' Populate ProductVariantSkuTable with response from ASPDNSF
			XpathDocument = XmlRpc.NewXPathDocument(XmlResponse, False, True, Nothing)
			XPathNavigator = XpathDocument.CreateNavigator()
			' Each variant element sits inside its product element, so productid and sku are read
			' from the parent and combined with the variant's own fields; a product without a
			' variant element yields no row.
			XPathIterator = XPathNavigator.Select("/root/product/variant")
			Do While XPathIterator.MoveNext()
				Row = ProductVariantSkuTable.NewRow()
				Row("ProductID") = Common.GetXPathValue(XPathIterator.Current, "../productid", Nothing)
				Row("VariantID") = Common.GetXPathValue(XPathIterator.Current, "variantid", Nothing)
				' The store SKU is the product SKU followed by the variant suffix; for example,
				' product SKU ABC12 with suffix -BLU gives ABC12-BLU, and that is the value
				' ACCTivate SKUs are matched against.
				Row("SKU") = Common.GetXPathValue(XPathIterator.Current, "../sku", Nothing) & Common.GetXPathValue(XPathIterator.Current, "skusuffix", Nothing)
				ProductVariantSkuTable.Rows.Add(Row)
			Loop
			ProductVariantSkuTable.AcceptChanges()

			' Add columns for the ASPDNSF product ID and variant ID to the ACCTivate product availability DataTable
			ProductAvailability.Columns.Add("StorefrontProductID", GetType(System.Int32))
			ProductAvailability.Columns.Add("StorefrontVariantID", GetType(System.Int32))

			' Match up products from ACCTivate and ASPDNSF
			Dim DataView As DataView = New DataView(ProductAvailability, "", "SKU", DataViewRowState.CurrentRows)
			For Each Row In ProductVariantSkuTable.Rows
				' The view is sorted on SKU so FindRows can look up each store SKU; when several
				' ACCTivate rows share a SKU only the first found gets the IDs, and a store SKU
				' with no ACCTivate row sets nothing.
				Dim Match() As DataRowView = DataView.FindRows(Row("SKU"))
				If Not Match Is Nothing AndAlso UBound(Match) >= 0 Then
					Match(0)("StorefrontProductID") = Row("ProductID")
					Match(0)("StorefrontVariantID") = Row("VariantID")
				End If
			Next

			Request.Append( _
				"<AspDotNetStorefrontImport Verbose=""false"">" _
			)
			For Each Row In ProductAvailability.Rows
				' Only rows matched to a store product and variant, with a non-null Available
				' value, are sent; each becomes its own Transaction named by SKU, so errors that
				' Go logs can be traced to that SKU.
				If Not IsDBNull(Row("StorefrontProductID")) AndAlso Not IsDBNull(Row("StorefrontVariantID")) AndAlso Not IsDBNull(Row("Available")) Then
					Request.Append("<Transaction Name=""" & System.Web.HttpUtility.HtmlAttributeEncode(CStr(Row("SKU"))) & """>")
					' Quantity goes through CInt, which rounds halves to even, so 2.5 is sent as
					' 2.
					Request.Append("<Product Action=""Update"" ID=""" & Row("StorefrontProductID") & """>" & _
						"<Variants>" & _
						"<Variant Action=""Update"" ID=""" & Row("StorefrontVariantID") & """>" & _
						"<Inventory>" & CInt(Row("Quantity")) & "</Inventory>" & _
						"</Variant></Variants></Product>" _
					)
					Request.Append("</Transaction>")
				End If
			Next Row
			Request.Append("</AspDotNetStorefrontImport>")

			Go(Request.ToString, "export_inventory", DoWriteLog)

		End Sub

#End Region

#Region "IUploadShipments Members"

		Public Sub UploadShipments(ByVal ACCTivateTrackingNumbers As TrackingNumbers) Implements IUploadShipments.UploadShipments
			Dim Request As New StringBuilder
			Dim WriteCarrier As Boolean = Common.CBoolean(Template.GetOption("Shipment", "Carrier"), False, False)
			Dim TrackingNumberCount As New Generic.Dictionary(Of String, Integer)
			Request.Append( _
				"<AspDotNetStorefrontImport Verbose=""false"">" _
			)
			For Each Row As DataRow In ACCTivateTrackingNumbers.Orders.Rows
				Dim TrackingNumber As String = CType(Row("TrackingNumber"), String)
				' Repeated tracking numbers, compared without case, get a counter suffix so each
				' Transaction name differs: the first ABC stays ABC, a following abc becomes abc
				' (1), and a third ABC becomes ABC (2).
				If TrackingNumberCount.ContainsKey(LCase(TrackingNumber)) Then
					TrackingNumberCount(LCase(TrackingNumber)) += 1
					TrackingNumber &= " (" & TrackingNumberCount(LCase(TrackingNumber)) & ")"
				Else
					TrackingNumberCount.Add(LCase(TrackingNumber), 0)
				End If
				Request.Append("<Transaction Name=""" & System.Web.HttpUtility.HtmlAttributeEncode(TrackingNumber) & """>")
				Request.Append("<Set Table=""Orders"" ID=""" & Common.EscapeHTML(CType(Row("WebOrderNumber"), String), False) & """>")
				If Not IsDBNull(Row("ShipmentDate")) Then
					' Date.ToString uses the current culture's format, so the text sent depends on
					' the machine's regional settings.
					Request.Append("<ShippedOn>" & CType(Row("ShipmentDate"), Date).ToString & "</ShippedOn>")
				End If
				If WriteCarrier AndAlso Not IsDBNull(Row("Carrier")) Then
					Request.Append("<ShippedVia>" & Common.EscapeHTML(CType(Row("Carrier"), String), False) & "</ShippedVia>")
				End If
				' The unsuffixed tracking number is stored, cut to its first 100 characters; the
				' counter suffix only affects the Transaction name.
				Request.Append("<ShippingTrackingNumber>" & Common.EscapeHTML(Left(CType(Row("TrackingNumber") & "", String), 100), False) & "</ShippingTrackingNumber>")
				Request.Append("</Set>")
				Request.Append("</Transaction>")
			Next
			Request.Append("</AspDotNetStorefrontImport>")

			Me.Go(Request.ToString, "export_shipments", Me.Template.WriteLog)

		End Sub

#End Region

		''' <summary>
		''' When Filters is given it becomes the import's DefaultWhereClause; orders come back
		''' oldest first in the store's DumpOrder package format, with card numbers requested.
		''' </summary>
		Public Sub Download(ByVal Filters As FilterOperator, ByVal OrdersOutFilename As String, ByVal CustomersOutFilename As String) Implements IGenericDownload.Download

			Dim Request As New StringBuilder
			Dim OrdersRequest As String
			Dim Response As String
			Dim CustomerId_Index As New Hashtable
			Dim DoWriteLog As Boolean = Common.CBoolean(Template.GetOption("Development", "VerboseLogging"), False, False)

			Dim WhereClause As String
			If Filters Is Nothing Then
				WhereClause = String.Empty
			Else
				WhereClause = "<DefaultWhereClause>" & Common.EscapeHTML(Filters.ToString, False) & "</DefaultWhereClause>"
			End If

			' Download orders
			OrdersRequest = _
				"<AspDotNetStorefrontImport Verbose=""false"">" & _
				"<Get Table=""Orders"" Name=""NewOrders"">" & _
				"<XmlPackage RuntimeParams=""ShowCardNumber=true"">DumpOrder.xml.config</XmlPackage>" & _
				WhereClause & _
				"<OrderBy>OrderDate asc</OrderBy>" & _
				"</Get>" & _
				"</AspDotNetStorefrontImport>"
			Response = Me.Go(OrdersRequest, "import_new_orders", DoWriteLog)

			Dim Doc As New XmlDocument
			Dim Nav As XPathNavigator
			Dim Iter As XPathNodeIterator

			Dim ErrorOccurred As Boolean = False
			Doc.InnerXml = Response
			Nav = Doc.CreateNavigator

			' Write an error note for each error returned and log any errors
			Iter = Nav.Select("Error")
			' Selecting Error from the document root matches only an Error document element;
			' errors inside single transactions are logged as warnings by Go instead.
			Do While Iter.MoveNext()
				Log.LogNote(Iter.Current.GetAttribute("Message", String.Empty), DataExchange.Log.EntryType.ErrorNote, False, Nothing, False)
				ErrorOccurred = True
			Loop

			' If an error is encountered during the AspDotNetStorefrontImport, do not proceed because we don't 
			' want to overwrite the last successful download with a failed one
			If ErrorOccurred Then
				Throw New ACCTivateException("An error occurred while downloading orders from the web shopping cart.")
			End If

			' These fields carry whole XML documents as escaped text; they are reparsed as child
			' elements so the XSLT can address their contents rather than a string.
			Dim XmlResponses As XPathNodeIterator = Nav.Select("AspDotNetStorefrontImportResult/Get/Order/FinalizationData|AspDotNetStorefrontImportResult/Get/Order/OrderItems/Item/ShippingDetail|AspDotNetStorefrontImportResult/Get/Order/RTShipResponse|AspDotNetStorefrontImportResult/Get/Order/RTShipRequest")
			Dim ResponseAsString As String
			While XmlResponses.MoveNext()
				' Only values that start with < are reparsed; any other text is left as it is.
				If Left(Trim(XmlResponses.Current.Value), 1) = "<" Then
					ResponseAsString = XmlResponses.Current.Value
					' The exact utf-8 declaration is removed first, then the pattern catches any
					' other form; a bare &Xml is escaped so that the text parses. Setting InnerXml
					' works because a navigator over an XmlDocument is editable.
					ResponseAsString = Replace(ResponseAsString, "<?xml version=""1.0"" encoding=""utf-8""?>", "")
					ResponseAsString = Replace(ResponseAsString, "&Xml", "&amp;Xml")
					ResponseAsString = XmlDeclarationExp.Replace(ResponseAsString, "")
					XmlResponses.Current.InnerXml = ResponseAsString
				End If
			End While

			' Download customer export
			If CustomersOutFilename <> "" Then
				Dim Cdex As Integer

				Request.Append( _
					"<AspDotNetStorefrontImport Verbose=""false"">" _
				)

				' Iterate over each distinct customer ID from Dump Orders export
				Iter = Nav.Select("AspDotNetStorefrontImportResult/Get/Order/CustomerID")
				Cdex = 0
				Do While Iter.MoveNext()
					' IDs are compared in lowercase so each customer is requested once whatever
					' its case; Cdex numbers the Get names Request0, Request1 and so on, and
					' counts the requests.
					If Not CustomerId_Index.Contains(LCase(Iter.Current.Value)) Then
						' Save index of customer ID because we don't want to add a request for a customer more than once
						CustomerId_Index.Add(LCase(Iter.Current.Value), True)
						Request.Append( _
							"<Get Table=""Customer"" Name=""Request" & Cdex & """>" & _
							"<XmlPackage>DumpCustomer.xml.config</XmlPackage>" & _
							"<Criteria CustomerID=""" & WebserviceUtilities.EscapeHTML(Iter.Current.Value) & """/>" & _
							"</Get>" _
						)
						Cdex += 1
					End If
				Loop
				Request.Append( _
					"</AspDotNetStorefrontImport>" _
				)

				' Only request the customers if necessary
				If Cdex = 0 Then
					' With no orders the builder holds only the wrapper elements, and emptying it
					' makes the Request.Length test below skip the customer call; it also stays
					' empty when no customers file is wanted.
					Request.Remove(0, Request.Length)
				End If
			End If

			' Reads the edited document back, so the saved file carries the reparsed embedded XML
			' rather than the raw response.
			Response = Doc.InnerXml

			' The orders file is written and transformed before customers are requested, so an
			' error in the customer call is thrown after the orders output already exists.
			WebShoppingCartSync.WriteText(Me.TempDirectory, "aspdotnetstorefront_orders.xml", Response)

			' Transform Asp.net StoreFront export into ACCTivate import file
			State.Transform( _
				Me.Session.Application.Configuration.GetACCTivatePath, _
				ImportOrdersXslt, "aspdotnetstorefront_orders.xml", _
				OrdersOutFilename)

			If Request.Length > 0 Then
				Response = Go(Request.ToString, "import_customers", DoWriteLog)

				Doc = New XmlDocument
				ErrorOccurred = False
				Doc.InnerXml = Response
				Nav = Doc.CreateNavigator

				' Write an error note for each error returned and log any errors
				Iter = Nav.Select("Error")
				' The customer response gets the same Error document check as the orders response.
				Do While Iter.MoveNext()
					Log.LogNote(Iter.Current.GetAttribute("Message", String.Empty), DataExchange.Log.EntryType.ErrorNote, False, Nothing, False)
					ErrorOccurred = True
				Loop

				' If an error is encountered during the AspDotNetStorefrontImport, do not proceed because we don't 
				' want to overwrite the last successful download with a failed one
				If ErrorOccurred Then
					Throw New ACCTivateException("An error occurred while downloading customers from the web shopping cart.")
				End If

				WebShoppingCartSync.WriteText(Me.TempDirectory, "aspdotnetstorefront_customers.xml", Response)

				' Transform Asp.net StoreFront export into ACCTivate import file
				If CustomersOutFilename <> "" Then
					State.Transform( _
						Me.Session.Application.Configuration.GetACCTivatePath, _
						ImportCustomersXslt, "aspdotnetstorefront_customers.xml", _
						CustomersOutFilename)
				End If
			End If
		End Sub


		''' <summary>
		''' Sends one import document and blocks until the reply arrives or Cancel is called; with
		''' WriteLog set and a non-empty Name, the request and response are saved in the Protocol
		''' subfolder as Name_request.xml and Name_response.xml.
		''' </summary>
		Public Function Go(ByVal Request As String, ByVal Name As String, ByVal WriteLog As Boolean) As String

			Dim WebService As New AspDotNetStorefrontImportWebService
			If WriteLog AndAlso Name <> "" Then WebShoppingCartSync.WriteText(TempDirectory & "\Protocol", Name & "_request.xml", Request)
			WebService.Url = Me.Template.Url

			' Reset before the call starts, so the wait loop does not exit on an earlier call's
			' completion.
			Completed = False
			AddHandler WebService.DoItUsernamePwdCompleted, AddressOf Me.DoItUsernamePwdCompleted

			Dim Response As String
			Try
				Try
					WebService.DoItUsernamePwdAsync(Me.Template.Username, Me.Template.Password, Request)

					SyncLock MonitorObject
						' Wait releases the lock while blocked; looping on the flags keeps waiting
						' if it wakes without either flag set.
						Do While Not (Completed Or Canceled)
							Threading.Monitor.Wait(MonitorObject)
						Loop
					End SyncLock
					If Canceled Then
						' The pending call is abandoned and a cancel exception is raised, so no
						' response is returned.
						WebService.CancelAsync(Nothing)
						Throw New ACCTivateCancelException("Operation was canceled by the user.")
					End If
					Response = AsyncResult.Result
				Catch ex As System.Reflection.TargetInvocationException
					Common.PreserveStackTrace(ex.InnerException)
					Throw ex.InnerException
				End Try
			Finally
				AsyncResult = Nothing
			End Try
			If WriteLog AndAlso Name <> "" Then WebShoppingCartSync.WriteText(TempDirectory & "\Protocol", Name & "_response.xml", Response)

			' Write each error message to the log file
			Dim Xml As New XPathParser(Response)
			Dim Iter As XPathNodeIterator
			Dim TransName, ErrMsg As String
			' Errors inside individual Transaction elements are only logged as warnings, not
			' thrown, so one bad row does not fail the whole import; the response is returned
			' either way.
			Iter = Xml.Select("/AspDotNetStorefrontImportResult/Transaction")
			Do While Iter.MoveNext()
				TransName = Xml.GetXPathValue(Iter.Current, "@Name")
				ErrMsg = Xml.GetXPathValue(Iter.Current, "Error/@Message")
				If ErrMsg <> "" Then
					Log.LogNote("Error returned from webservice for '" & TransName & "': " & ErrMsg, DataExchange.Log.EntryType.WarningNote, False, Nothing, False)
				End If
			Loop
			Return Response
		End Function

		''' <summary>
		''' Runs a statement through the service's ExecuteSQL command; the SQL is escaped as element
		''' text, and any result is dropped apart from Go's error logging.
		''' </summary>
		Public Sub ExecuteSQL(ByVal Sql As String, ByVal Name As String, ByVal WriteLog As Boolean)

			Dim Request As String

			Request = "<AspDotNetStorefrontImport><ExecuteSQL Name=""Execute""><SQL>" & WebserviceUtilities.EscapeHTML(Sql) & "</SQL></ExecuteSQL></AspDotNetStorefrontImport>"

			' Send Db_Query request to aspdotnetstorefront
			Go(Request, Name, WriteLog)

		End Sub

		Public Function QuerySQL(ByVal Sql As String, ByVal Name As String, ByVal WriteLog As Boolean) As String
			Dim Request As String

			' The caller's SELECT must not have its own FOR XML clause; it is wrapped so SQL
			' Server builds the whole result set into one xml value, returned in a single column
			' named Result.
			Request = "<AspDotNetStorefrontImport><Query Name=""Query""><SQL>DECLARE @XML AS xml SET @XML = (" & WebserviceUtilities.EscapeHTML(Sql) & " FOR XML AUTO, ELEMENTS, ROOT) SELECT @XML AS 'Result'</SQL></Query></AspDotNetStorefrontImport>"

			' Send Db_Query request to aspdotnetstorefront
			Dim Response As String = Go(Request, Name, WriteLog)

			' Get SQL XML-formatted result
			Dim vXpathDocument As XPathDocument = XmlRpc.NewXPathDocument(Response, False, True, Nothing)
			Dim vNavigator As XPathNavigator = vXpathDocument.CreateNavigator
			' Only the first result row is read; an empty string is returned when there is none.
			Dim Iter As XPathNodeIterator = vNavigator.Select("/AspDotNetStorefrontImportResult/Query/row/result")
			If Iter.MoveNext() Then
				Return Iter.Current.Value
			End If

			Return ""
		End Function
	End Class
End Namespace
