Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' ComVisible exposes this factory interface to COM, which has no overloading. Each variant
	''' here therefore has its own numbered name, such as NewApplicationConfiguration1 to 6,
	''' NewSalesOrder2 or NewReport2, and each name maps to a single parameter list.
	''' </summary>
	<ComVisible(True)>
	Public Interface IComInterop
		''' <summary>
		''' Carries the exception object itself. GetExceptions and GetLastException below let a
		''' caller read errors back by polling.
		''' </summary>
		Event UnhandledExceptionWasThrown(ByVal ex As System.Exception)
		Function GetExceptions() As List(Of Exception)
		Function GetLastException() As Exception
		Function NewApplicationConfiguration() As IApplicationConfiguration
		''' <summary>
		''' The parameter lists grow step by step: 1 takes the path alone, 2 takes name and version,
		''' 3 adds ACCTivatePath, 4 adds EnableConnectionPooling, 5 adds CommandLine and 6 adds
		''' AppPath.
		''' </summary>
		Function NewApplicationConfiguration1(ByVal ACCTivatePath As String) As IApplicationConfiguration
		Function NewApplicationConfiguration2(ByVal ApplicationName As String, ByVal ApplicationVersion As String) As IApplicationConfiguration
		Function NewApplicationConfiguration3(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String) As IApplicationConfiguration
		Function NewApplicationConfiguration4(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String, ByVal EnableConnectionPooling As Boolean) As IApplicationConfiguration
		Function NewApplicationConfiguration5(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String, ByVal EnableConnectionPooling As Boolean, ByVal CommandLine As String) As IApplicationConfiguration
		Function NewApplicationConfiguration6(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal ACCTivatePath As String, ByVal EnableConnectionPooling As Boolean, ByVal CommandLine As String, ByVal AppPath As String) As IApplicationConfiguration
		''' <summary>
		''' Takes a configuration built by a NewApplicationConfiguration call. NewApplication2 also
		''' takes an ENAllocApplicationLicense, where ALLOCATION and AllocateLicense are the same
		''' value, 0.
		''' </summary>
		Function NewApplication1(ByVal ACCTivateConfig As IApplicationConfiguration) As IApplication
		Function NewApplication2(ByVal ACCTivateConfig As IApplicationConfiguration, ByVal AllocateApplicationLicense As ENAllocApplicationLicense) As IApplication
		''' <summary>
		''' TemplateIDs, Ranges and Fields are passed ByRef, so the callee may replace the caller's
		''' arrays. Variants 2 to 4 take a single template, by ID or as an object, and variant 2
		''' also takes an orders recordset.
		''' </summary>
		Function NewWebShoppingCartSync(ByVal User As IUser, ByRef TemplateIDs() As String, ByRef Ranges() As String, ByRef Fields() As String, ByVal Reimport As Boolean) As IWebShoppingCartSync
		Function NewWebShoppingCartSync2(ByVal User As IUser, ByVal TemplateID As String, ByVal OrdersRS As ADODB.Recordset, ByVal RollbackOnWarnings As Boolean) As IWebShoppingCartSync
		Function NewWebShoppingCartSync3(ByVal User As IUser, ByVal TemplateID As String) As IWebShoppingCartSync
		Function NewWebShoppingCartSync4(ByVal User As IUser, ByVal Template As IShoppingCartTemplate) As IWebShoppingCartSync
		Function NewCommon() As ICommon
		Function NewInventory() As IInventory
		Function NewPO() As IPO
		Sub SetTestMode(ByVal Value As Boolean)
		Function NewBackgroundInventoryPost(ByVal User As IUser) As IBackgroundInventoryPost
		Function NewBackgroundOrderChanges(ByVal User As IUser) As IBackgroundOrderChanges
		''' <summary>
		''' Both trailing parameters are Optional, so a caller may pass only Session and Template.
		''' </summary>
		Function NewConnectorState(ByVal Session As ISession, ByVal Template As IShoppingCartTemplate, Optional ByVal TempDirectory As String = "", Optional ByVal Log As IDataExchangeLog = Nothing) As IConnectorState
		Function NewImpExpColumns(ByVal Session As ISession) As IImpExpColumns
		Function NewImportDocument(ByVal Session As ISession, ByVal Mapping As IImportMapping) As IImportDocument
		''' <summary>
		''' The three inventory import factories share one signature: the import document, a
		''' WriteToDb flag and DefaultTransactionDate.
		''' </summary>
		Function NewImportInventoryBalanceAdjustments(ByVal Import As IImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As Date) As IImport
		Function NewImportInventoryReceipts(ByVal Import As IImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As Date) As IImport
		Function NewImportInventoryTransfers(ByVal Import As IImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As Date) As IImport
		Function NewImportMapping(ByVal Session As ISession) As IImportMapping
		Function NewImportSourceFile() As IImportSourceFile
		Function NewCustomer(ByVal Session As ISession) As ICustomer
		Function NewSalesOrder(ByVal Session As ISession) As ISalesOrder
		''' <summary>
		''' Builds an order from recordsets the caller supplies. RecordsetUtilities and rsPayment
		''' are Optional and default to Nothing.
		''' </summary>
		Function NewSalesOrder2(ByVal Session As ISession, ByVal rsOrder As ADODB.Recordset, ByVal rsOrderDetail As ADODB.Recordset, ByVal rsOrderDetailLot As ADODB.Recordset, Optional ByVal RecordsetUtilities As Object = Nothing, Optional ByVal rsPayment As ADODB.Recordset = Nothing) As ISalesOrder
		Function NewIntacct(ByVal Session As ISession) As IIntacct
		Function NewIntacct2(UserID As String, Password As String, CompanyID As String, EntityID As String, Session As ISession) As IIntacct
		''' <summary>
		''' Unlike NewIntacct and NewIntacct2, this one takes no ISession, only credentials and an
		''' application configuration.
		''' </summary>
		Function NewIntacctNoSession(UserID As String, ByVal Password As String, ByVal CompanyID As String, ByVal EntityID As String, ACCTivateConfig As IApplicationConfiguration) As IIntacct
		Function NewInventoryLotSerials1(ByVal Session As ISession) As IInventoryLotSerials
		Function NewInventoryLotSerials2(ByVal Session As ISession, ByVal LotSerialRecords As ADODB.Recordset) As IInventoryLotSerials
		Function NewInventorySession(ByVal Session As ISession, ByVal InvSessionRS As ADODB.Recordset, ByVal InvTransactionsRS As ADODB.Recordset, ByVal InvDetailsRS As ADODB.Recordset, ByVal InvComponentsRS As ADODB.Recordset) As IInventorySession
		Function NewSalesOrderTimeFromIssue(ByVal Session As ISession, ByVal GUIDIssue As String) As ISalesOrder
		Function NewSalesOrderMaterialsFromIssue(ByVal Session As ISession, ByVal GUIDIssue As String) As ISalesOrder
		''' <summary>
		''' The two FromIssue pairs differ only in the Details recordset that the 2 variants add.
		''' </summary>
		Function NewSalesOrderTimeFromIssue2(ByVal Session As ISession, ByVal GUIDIssue As String, ByVal Details As ADODB.Recordset) As ISalesOrder
		Function NewSalesOrderMaterialsFromIssue2(ByVal Session As ISession, ByVal GUIDIssue As String, ByVal Details As ADODB.Recordset) As ISalesOrder
		''' <summary>
		''' ByGUID defaults to True, so omitting it is the same as passing True.
		''' </summary>
		Function NewSalesOrder3(ByVal Session As ISession, ByVal OrderPK As String, Optional ByVal ByGUID As Boolean = True) As ISalesOrder
		''' <summary>
		''' All six address factories take only a user and return IAddressBase, so callers see only
		''' the IAddressBase members unless they cast.
		''' </summary>
		Function NewAddressBase(ByVal User As IUser) As IAddressBase
		Function NewPOShipToAddress(ByVal User As IUser) As IAddressBase
		Function NewSoldToAddress(ByVal User As IUser) As IAddressBase
		Function NewShipToAddress(ByVal User As IUser) As IAddressBase
		Function NewIssueAddress(ByVal User As IUser) As IAddressBase
		Function NewOverridableIssueAddress(ByVal User As IUser) As IAddressBase
		Function NewSMTP(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal UserName As String, ByVal Password As String, ByVal UseTLS As Boolean) As ISMTP
		Function NewAttachmentsModel() As IAttachmentsModel
		Function NewDBVerify(ApplicationConfig As IApplicationConfiguration) As IDBVerify
		Function NewProcessCreditCard(Session As ISession, CCProcessor As ENCCProcessor, TestMode As Boolean) As IProcessCreditCard
		''' <summary>
		''' Returns the path and also sets DataPathInConfig through ByRef as a second result.
		''' </summary>
		Function GetLogParentPath(ByVal ACCTivatePath As String, ByRef DataPathInConfig As Boolean) As String
		''' <summary>
		''' Both readers return an IReadonlyEmailMessage: this one from a message path, the next
		''' from a storage object passed as Object.
		''' </summary>
		Function NewMimeMessage(ByVal MessagePath As String) As IReadonlyEmailMessage
		Function NewOutlookMessage(IStorage As Object) As IReadonlyEmailMessage
		''' <summary>
		''' Typed as Object, so callers must cast the result themselves.
		''' </summary>
		Function NewProductComponentTrackTraceSource(User As IUser, GUIDProduct As String) As Object
		Function NewImportProductAlt(Import As IImportDocument, WriteToDb As Boolean) As IImport
		Function NewImportProductClass(Import As IImportDocument, WriteToDb As Boolean) As IImport
		Function NewImportProductType(Import As IImportDocument, WriteToDb As Boolean) As IImport
		Function NewXPathParser(Xml As String) As IXPathParser
		Function NewStyleGen() As IStyleGen
		Function NewCmdBarUtil() As ICmdBarUtil
		Function NewOrderManagementBars(Session As ISession) As IDocumentManagementBars
		Function NewEmailMessage() As IEmailMessage
		Function NewAdhocFilter() As IAdhocFilter
		''' <summary>
		''' NewReport needs a settings object, while NewReport2 takes the session and ReportID
		''' directly. Criteria come from NewRptCriteria.
		''' </summary>
		Function NewReport(ByVal Info As IReportSettings, ByVal Criteria As IRptCriteria) As IReport
		Function NewReport2(ByVal Session As ISession, ByVal ReportID As String, ByVal Criteria As IRptCriteria) As IReport
		Function NewReportSettings(ByVal Session As ISession, ByVal ReportID As String) As IReportSettings
		Function NewReportSettingsByReportPath(ByVal Session As ISession, ByVal ReportPath As String) As IReportSettings
		Function NewRptCriteria() As IRptCriteria
		Function NewRptCriterion() As IRptCriterion
		Function NewRptSelectionCriterion() As IRptSelectionCriterion
		''' <summary>
		''' The three template factories load either by template and document ID, by template ID
		''' alone, or from eleven caller-built recordsets plus an IRecordsetUtilities.
		''' </summary>
		Function NewShoppingCartTemplate(Session As ISession, TemplateID As String, DocumentID As String) As IShoppingCartTemplate
		Function NewShoppingCartTemplate2(Session As ISession, TemplateID As String) As IShoppingCartTemplate
		Function NewShoppingCartTemplate3(Session As ISession, ImportRS As ADODB.Recordset, ImportSourceFileRS As ADODB.Recordset, ImportSourceFieldsRS As ADODB.Recordset, TemplateOptionsRS As ADODB.Recordset, ImportMapRS As ADODB.Recordset, ImportConversionRS As ADODB.Recordset, NamespaceRS As ADODB.Recordset, TableMapRS As ADODB.Recordset, CodeConversionRS As ADODB.Recordset, SkuRS As ADODB.Recordset, ImpExpFileTypeRS As ADODB.Recordset, ByVal RecordsetUtilities As IRecordsetUtilities) As IShoppingCartTemplate
		Function NewWorkOrderDataSet(Session As ISession) As IWorkOrderDataSet
		''' <summary>
		''' RecordsetUtilities is Optional and defaults to Nothing.
		''' </summary>
		Function NewImportRecord(Optional ByVal RecordsetUtilities As IRecordsetUtilities = Nothing) As IImportRecord
		Function NewImportRecords() As IImportRecords
		Function NewImportProduct() As IImportProduct
		Function NewPicklist(ByVal Session As ISession, ByVal GUIDPicklist As String) As IPicklist
		Function NewExcelDataOnlyFormatOptionsWrapper() As IExcelDataOnlyFormatOptionsWrapper
		''' <summary>
		''' Takes the columns as one string and returns the member-less IColumnSortList.
		''' </summary>
		Function NewColumnSortList(Columns As String) As IColumnSortList
		''' <summary>
		''' SignalControl is Optional and defaults to Nothing.
		''' </summary>
		Function NewShippingWorkstationSync(User As IUser, Optional SignalControl As ISignalControl = Nothing) As IShippingWorkstationSync
		Function NewDataExchangeLog() As IDataExchangeLog
	End Interface
End Namespace
