' Downloads single orders or customers from a BigCommerce store through its XML API. Each method
' builds an xmlrequest carrying the template's username and token, posts it with XmlRpc, checks
' the status with ValidateResponse and saves the reply as OutBasename.xml in the temp directory.
' Cancel stops a post in progress through the same XmlRpc instance.
Imports System.Xml
Imports System.Xml.XPath


Namespace ACCTivateApp.ACCTivate.DataExchange

	Public Class BigCommerceConnector
		Inherits ShoppingCartConnector
		Implements IDownloadOrder
		Implements IDownloadCustomer

		''' <summary>
		''' Created in the constructor and shared by every request, so Cancel can reach a post in
		''' progress.
		''' </summary>
		Protected XmlRpc As XmlRpc


		' Cancels the current operation.
		Public Overrides Sub Cancel()
			' Sets the base class flag and aborts the current XmlRpc request.
			m_Cancel = True
			XmlRpc.Cancel()
		End Sub

		Public Overrides ReadOnly Property WebStoreType() As String
			Get
				Return "BigCommerce"
			End Get
		End Property


		Public Sub New(ByVal State As ConnectorState)
			MyBase.New(State)
			Me.XmlRpc = New XmlRpc
		End Sub

#Region " IDownloadOrders Members "

		''' <summary>
		''' The template's password field is sent as the API user token.
		''' </summary>
		Public Sub DownloadOrder(ByVal OrderNumber As String, ByVal OutBasename As String) Implements IDownloadOrder.DownloadOrder
			Dim Request As String
			Dim XmlResponse As XPathNavigator

			' Get order data from XML API
			Request = "<xmlrequest>" & _
							"  <username>" & Common.EscapeHTML(Template.Username, False) & "</username>" & _
							"  <usertoken>" & Common.EscapeHTML(Template.Password, False) & "</usertoken>" & _
							"  <requesttype>orders</requesttype>" & _
							"  <requestmethod>GetOrder</requestmethod>" & _
							"  <details>" & _
								"    <orderId>" & Common.EscapeHTML(OrderNumber, False) & "</orderId>" & _
							"  </details>" & _
						"</xmlrequest>"
			XmlResponse = XmlRpc.PostRequestReturnXml( _
								Template.Url, _
								Request, _
								TempDirectory, _
								OutBasename, _
								Template.WriteLog, _
								"text/xml", _
								False _
							)
			' A failed status throws before anything is written, so a rejected request leaves no
			' file.
			ValidateResponse(XmlResponse)

			' Save order data response to file
			WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", XmlResponse.InnerXml())

		End Sub

#End Region

#Region "IDownloadCustomer Members"

		''' <summary>
		''' Uses GetCustomers with idFrom and idTo both set to CustomerID, a range that covers only
		''' that customer.
		''' </summary>
		Public Sub DownloadCustomer(ByVal CustomerID As String, ByVal OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
			Dim Request As String
			Dim XmlResponse As XPathNavigator

			' Get customer data from XML API
			Request = "<xmlrequest>" & _
							"  <username>" & Common.EscapeHTML(Template.Username, False) & "</username>" & _
							"  <usertoken>" & Common.EscapeHTML(Template.Password, False) & "</usertoken>" & _
							"  <requesttype>customers</requesttype>" & _
							"  <requestmethod>GetCustomers</requestmethod>" & _
							"  <details>" & _
								"    <idFrom>" & Common.EscapeHTML(CustomerID, False) & "</idFrom>" & _
								"    <idTo>" & Common.EscapeHTML(CustomerID, False) & "</idTo>" & _
							"  </details>" & _
						"</xmlrequest>"
			XmlResponse = XmlRpc.PostRequestReturnXml( _
								Template.Url, _
								Request, _
								TempDirectory, _
								OutBasename, _
								Template.WriteLog, _
								"text/xml", _
								False _
							)
			ValidateResponse(XmlResponse)

			' Save customer data response to file
			WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", XmlResponse.InnerXml())

		End Sub

#End Region

		Protected Sub ValidateResponse(ByVal Response As XPathNavigator)
			' The status is compared in upper case, so success in any letter case passes; any
			' other or missing status throws with the service's errormessage text.
			If UCase(Common.GetXPathValue(Response, "/response/status", Nothing)) <> "SUCCESS" Then
				Throw New ACCTivateException("BigCommerce returned exception: " & Common.GetXPathValue(Response, "/response/errormessage", Nothing))
			End If
		End Sub


	End Class


End Namespace
