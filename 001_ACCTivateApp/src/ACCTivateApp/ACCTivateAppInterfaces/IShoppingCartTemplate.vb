Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Settings are read and written by OptionGroup and OptionName. Code conversions are managed
	''' through SetCodeConversion, ClearCodeConversionFlags and AddCodeConversions. Update takes a
	''' session, and two reset methods choose which parts to reset through five flags each.
	''' </summary>
	Public Interface IShoppingCartTemplate
		Property Url As String
		ReadOnly Property FileType As String
		Property Username As String
		Property Password As String
		ReadOnly Property DocumentID As String
		ReadOnly Property GUIDTemplate As String
		Property TemplateID As String
		Property Active As Boolean
		''' <summary>
		''' The option accessors are asymmetric: GetOption returns a String, while SetOption accepts
		''' any Object value.
		''' </summary>
		Function GetOption(ByVal OptionGroup As String, ByVal OptionName As String) As String
		Sub SetOption(ByVal OptionGroup As String, ByVal OptionName As String, ByVal Value As Object)
		''' <summary>
		''' SetCodeConversion takes a Code, two base-ID and ID pairs and an Overwrite flag in one
		''' call.
		''' </summary>
		Sub SetCodeConversion(ByVal Code As String, ByVal WebBaseID As String, ByVal WebID As String, ByVal AcctivateBaseID As String, ByVal AcctivateID As String, ByVal Overwrite As Boolean)
		''' <summary>
		''' CodesNeedToBeDownloaded and AddCodeConversions both take an IShoppingCartConnector
		''' argument.
		''' </summary>
		Function CodesNeedToBeDownloaded(ByVal Connector As IShoppingCartConnector) As Boolean
		Sub ClearCodeConversionFlags()
		Sub AddCodeConversions(ByVal Connector As IShoppingCartConnector)
		Sub Update(ByVal Session As ISession)
		''' <summary>
		''' LastWebStoreProductUpdateDate is a nullable DateTime, so it can hold Nothing.
		''' </summary>
		Property LastWebStoreProductUpdateDate As DateTime?
		Property Description As String
		''' <summary>
		''' SetSource takes a session and a file type, while FileType itself is read-only.
		''' </summary>
		Sub SetSource(ByVal Session As ISession, ByVal FileType As String)
		''' <summary>
		''' ResetSource and ResetSource2 take the same five flags. The first takes an ISession and
		''' the second an IUser.
		''' </summary>
		Sub ResetSource(ByVal Session As ISession, ByVal ResetURL As Boolean, ByVal ResetXmlValues As Boolean, ByVal ResetOptions As Boolean, ByVal ResetMapping As Boolean, ByVal ResetConversions As Boolean)
		Sub ResetSource2(ByVal User As IUser, ByVal ResetURL As Boolean, ByVal ResetXmlValues As Boolean, ByVal ResetOptions As Boolean, ByVal ResetMapping As Boolean, ByVal ResetConversions As Boolean)
		''' <summary>
		''' LastOrderNumber and LastOrderTimestamp are writable strings, while SyncByTimestamp is
		''' read-only.
		''' </summary>
		Property LastOrderNumber As String
		Property LastOrderTimestamp As String
		ReadOnly Property SyncByTimestamp As Boolean
	End Interface
End Namespace
