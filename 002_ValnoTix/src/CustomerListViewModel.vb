' Configures the customer list: its item type and names, the fields users can filter on with their
' choice lists, the command that opens a customer, and the queries for filter columns and rows.
' DoQueryFilterColumns and DoQueryData override base ListViewModel steps. Each one creates a
' Queries object for the current user and wraps the async result in a notifying task or collection
' for binding.
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataPresentation.Queries

Imports ACCTivateApp.ACCTivateAppInterfaces

Public Class CustomerListViewModel
	Inherits ListViewModel


	Protected Overrides ReadOnly Property LocalRanking As Boolean = False

	Public Shared ReadOnly Property BlankCaption As String = "Customer List"

	Public Sub New(ByVal User As IUser)
		MyBase.New(User, True)
		_ItemType = DataPresentationTypes.Customer
		_NewItemTypeName = "Customer"
		_ItemTypeNamePlural = "Customers"
		_CanAddNew = True
		' Entries flagged True supply a SELECT that returns a column named Value, and entries
		' flagged False supply a comma-separated list such as "No,Yes". CreditStatus instead
		' passes FieldValueType.Multiple with its fixed choices.
		With FilterInfo.FieldValueList
			.Add("TaxIncluded", False, "No,Yes")
			.Add("CreditHold", False, "No,Yes")
			.Add("Status", False, "Inactive,Active")
			.Add("PopupNotes", False, "No,Yes")
			.Add("CreatedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
			.Add("UpdatedBy", True, "SELECT ID AS [Value] FROM tbAccess WHERE Active=1")
			.Add("IgnoreOverdueInvoices", False, "No,Yes")

			.Add("BranchID", True, "SELECT BranchID AS [Value] FROM tbBranch WHERE Active=1")
			.Add("CustomerType", True, "SELECT [CustomerType] AS [Value] FROM tbCustomerTypeInfo WHERE Active = 1")
			.Add("TaxCodeName", True, "SELECT Name AS [Value] FROM tbTaxCode WHERE Active=1")
			.Add("Taxable", False, "No,Yes")
			.Add("CustomerID", False, "")
			.Add("TermsCode", True, "SELECT TermsCode AS [Value] FROM tbTermsCode WHERE Status=1")
			.Add("SalespersonID", True, "SELECT [SalespersonID] AS [Value] FROM tbSalespersonInfo WHERE Status=1")
			.Add("SalespersonName", True, "SELECT [Name] AS [Value] FROM tbSalespersonInfo WHERE Status=1")
			.Add("CurrencyCode", True, "SELECT CurrencyCode AS [Value] FROM tbCurrency WHERE IsActive=1")

			.Add("CreditStatus", FieldValueType.Multiple, "Credit Hold,Overdue,Over Limit,Inactive")
		End With
	End Sub

	Public Overrides ReadOnly Property OpenItem As System.Windows.Input.RoutedCommand
		Get
			Return PresentationCommands.OpenCustomer
		End Get
	End Property

	Protected Overrides Sub DoQueryFilterColumns()
		Dim dpq As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)
		' The token from _CTSourceMeta is passed along so the query can be cancelled through that
		' source.
		FilterColumns = New NotifyTaskCompletion(Of DataTable)(dpq.GetCustomerFilterColumnsAsync(_CTSourceMeta.Token))
	End Sub

	Protected Overrides Sub DoQueryData()
		Dim dpq As New ACCTivateApp.ACCTivate.DataPresentation.Queries(_User)
		' The provider gets the current filter string, filter expression and sort order, together
		' with the count and list query methods. The pending collection is stored in
		' _ListDataPending.
		Dim Pvdr As New PresentationListProvider(_User, FilterString, FilterExpression, SortAscending, AddressOf dpq.GetCustomerCountAsync, AddressOf dpq.GetCustomerListAsync)
		_ListDataPending = New NotifyTaskCompletionCollection(Pvdr, 200)
	End Sub

	Public Overrides ReadOnly Property PanelColumns As String() = CustomerPanelColumns
End Class
