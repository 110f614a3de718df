' Connects the application to a Magento store over its REST API, inheriting the shared
' shopping-cart connector behaviour. The constructor puts the template's password into a bearer
' Authorization header. Every request in the partial class sends this header while passing empty
' Username and Password. Url builds endpoint addresses from the template URL, and CheckForErrors
' decides whether a reply's message field aborts the run or is only logged.
Imports ACCTivateApp.ACCTivate.DataExchange.Log

Namespace ACCTivateApp.ACCTivate.DataExchange

	Partial Public Class MagentoV2Connector
		Inherits ShoppingCartConnector
		Implements IDownloadOrdersByFilter, IDownloadCustomer, IUploadInventory, IUploadShipments, IUploadOrderStatusChanges,
		           IDecryptCCNumbers

		Sub New(State As ConnectorState)
			MyBase.New(State)
			' The header is added once, at construction, so the token in effect at that point is
			' used for every later request.
			m_AdditionalHeaders.Add("Authorization", $"Bearer {AccessToken}")
		End Sub

		Public Overrides ReadOnly Property WebStoreType As String
			Get
				Return "MagentoV2"
			End Get
		End Property

		Protected ReadOnly Property WriteLog As Boolean
			Get
				Return m_State.Template.WriteLog
			End Get
		End Property

		Protected ReadOnly Property Url As String
			Get
				Return Template.Url
			End Get
		End Property

		Protected ReadOnly Property Url(Path As String) As String
			Get
				' A slash is inserted only when the base lacks one, so bases ending with or
				' without a slash both give base/rest/V1/orders.
				Return Template.Url & If(Right(Template.Url, 1) <> "/", "/", "") & Path
			End Get
		End Property

		Protected ReadOnly Property Username As String
			Get
				Return ""
			End Get
		End Property

		Protected ReadOnly Property Password As String
			Get
				Return ""
			End Get
		End Property

		Protected ReadOnly Property AccessToken As String
			Get
				Return Template.Password
			End Get
		End Property

		Protected ReadOnly Property AdditionalHeaders As Dictionary(Of String, String)
			Get
				Return m_AdditionalHeaders
			End Get
		End Property

		''' <summary>
		''' A non-empty /root/message marks a Magento error reply. The return value is True in that
		''' case, which callers use when ThrowException is False.
		''' </summary>
		Private Function CheckForErrors(Response As JsonParser, Optional ThrowException As Boolean = True) As Boolean
			Dim Message As String = Response.GetValue("/root/message")
			If Message <> "" Then
				If ThrowException Then
					Throw New ACCTivateException($"Magento returned error message: {Message}")
				Else
					Log.LogNote($"Magento returned error: {Message}", EntryType.WarningNote)
				End If
				Return True
			End If
			Return False
		End Function

		Private m_XmlRpc As New XmlRpc
		Private m_CCDecryptor As New MagentoCCNumberDecryptor(Log)
		Private m_AdditionalHeaders As New Dictionary(Of String, String)

	End Class
End Namespace
