' Downloads orders and single customers from the Magento REST API and saves each reply as
' pretty-printed XML through the connector state. DownloadOrders walks the order listing page by
' page and writes one partial file per page. DownloadCustomer fetches one record and reshapes it
' so it has the same root/items/item layout as a listing. Each reply passes through CheckForErrors
' before anything is written.
Imports System.Xml

Namespace ACCTivateApp.ACCTivate.DataExchange
	Partial Public Class MagentoV2Connector

		Public Sub DownloadOrders(Filter As FilterOperator, OutBasename As String) Implements IDownloadOrdersByFilter.DownloadOrders
			Dim FilterText As String = MagentoV2RestFilters.ToMagentoFilter(Filter)
			Dim PageSize As String
			Dim Page As Integer

			Page = 1
			While True
				PageSize = $"{FilterText}&searchCriteria[currentPage]={Page}&searchCriteria[pageSize]=100"
				' A leading ampersand is replaced by the question mark that opens the query
				' string. For example, an empty filter gives
				' ?searchCriteria[currentPage]=1&searchCriteria[pageSize]=100.
				If Left(PageSize, 1) = "&" Then
					PageSize = $"?{Mid(PageSize, 2)}"
				End If
				Dim Url1 As String = Url($"rest/V1/orders{PageSize}")
				Dim Response As String = m_XmlRpc.GetRequestReturnString(Url1, m_State, $"{OutBasename}-partial-{Page}", AdditionalHeaders, Username, Password, False, 0)
				Dim Parser As New JsonParser(Response)
				CheckForErrors(Parser)
				' The page size comes from the reply rather than the 100 requested, so the page
				' count matches whatever size the server actually used.
				Dim PageSizeValue As Decimal = CDec2(Parser.GetValue("/root/page_size"), 100)
				Dim TotalCount As Decimal = CDec2(Parser.GetValue("/root/total_count"), 0)
				' This is ceiling division: a total of 250 with a page size of 100 gives (250 +
				' 99) \ 100 = 3 pages.
				Dim NumPages As Long = (TotalCount + PageSizeValue - 1) \ PageSizeValue

				m_State.WriteFile($"{OutBasename}-partial-{Page}.xml", Parser.PrettyPrint)

				Page = Page + 1
				' When nothing matches, NumPages is 0, so the loop still writes the first page and
				' then stops.
				If Page > NumPages Then
					Exit While
				End If
			End While
		End Sub

		Private Function CreateElement(Doc As XmlDocument, Name As String, Type As String) As XmlElement
			Dim Node As XmlElement
			Dim AttrType As XmlAttribute

			Node = Doc.CreateElement(Name)
			If Type <> "" Then
				AttrType = Doc.CreateAttribute("type")
				AttrType.Value = Type
				Node.Attributes.Append(AttrType)
			End If

			Return Node
		End Function

		''' <summary>
		''' Wraps the single object under /root as root/items/item, typed object/array/object, so
		''' one customer parses like a one-item listing.
		''' </summary>
		Private Function SingletonToArray(Xml As String) As XPathParserXmlDocument
			Dim Doc As XPathParserXmlDocument
			Dim TargetDoc As XmlDocument
			Dim Root As XmlElement
			Dim Items As XmlElement
			Dim Item As XmlElement
			Dim Children As XPath.XPathNodeIterator

			Doc = New XPathParserXmlDocument(Xml)

			TargetDoc = New XmlDocument
			Root = CreateElement(TargetDoc, "root", "object")
			TargetDoc.AppendChild(Root)
			Items = CreateElement(TargetDoc, "items", "array")
			Root.AppendChild(Items)
			Item = CreateElement(TargetDoc, "item", "object")
			Items.AppendChild(Item)
			Children = Doc.Select("/root/*")
			Item.CopyAndAddChildren(Children)

			Return New XPathParserXmlDocument(TargetDoc)
		End Function

		Public Sub DownloadCustomer(CustomerID As String, OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
			Dim Response As String
			Dim Parser As JsonParser
			Dim Url1 As String = Url($"{If(Right(Url, 1) <> "/", "/", "")}rest/V1/customers/{EscapeURL(CustomerID)}")

			Response = m_XmlRpc.GetRequestReturnString(Url1, m_State, OutBasename, AdditionalHeaders, Username, Password, False, 0)

			Parser = New JsonParser(Response)
			CheckForErrors(Parser)
			Dim Doc As XPathParserXmlDocument = SingletonToArray(Parser.PrettyPrint)
			m_State.WriteFile($"{OutBasename}.xml", Doc.PrettyPrint)
		End Sub

	End Class
End Namespace
