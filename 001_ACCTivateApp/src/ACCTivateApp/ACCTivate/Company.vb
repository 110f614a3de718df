Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

''' <summary>
''' One company database: its options (tbSystemOption), its company record (tbSystem) and the
''' small lookup tables that documents consult again and again (branches, warehouses, locations,
''' tax, terms, currencies, workflow statuses...). Each table is read once on first use and kept
''' until RefreshInPlace; Refresh gives a new Company that reads everything again.
''' </summary>
<ComVisible(True), ClassInterface(ClassInterfaceType.None)>
Public Class Company
    Implements ICompany

    Private ReadOnly m_CompanyConnectionInformation As CompanyConnectionInformation
    Private ReadOnly m_Tables As New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)
    Private m_Options As DataTable
    Private m_IntuitPaymentsAccessToken As String

    Friend Sub New(ByVal CompanyConnectionInformation As CompanyConnectionInformation)
        m_CompanyConnectionInformation = CompanyConnectionInformation
    End Sub

    Public ReadOnly Property CompanyConnectionInformation As CompanyConnectionInformation
        Get
            Return m_CompanyConnectionInformation
        End Get
    End Property

    Public ReadOnly Property CompanyID As String
        Get
            Return m_CompanyConnectionInformation.CompanyIniInfo.CompanyID
        End Get
    End Property

    Private ReadOnly Property Application As Application
        Get
            Return m_CompanyConnectionInformation.Application
        End Get
    End Property

    Public Function OpenUser(ByVal LogonID As String, ByVal Password As String, ByVal MachineName As String, ByVal AllocateUserLicense As Boolean) As User
        Return New User(Me, LogonID, Password, MachineName, AllocateUserLicense)
    End Function

    Public Function OpenUser(ByVal GUIDAccess As Guid, ByVal MachineName As String, ByVal AllocateUserLicense As Boolean) As User
        Return New User(Me, GUIDAccess, MachineName, AllocateUserLicense)
    End Function

    ''' <summary>
    ''' A new Company on the same connection, which reads options and tables afresh.
    ''' </summary>
    Public Function Refresh() As Company
        Return New Company(m_CompanyConnectionInformation)
    End Function

    ''' <summary>
    ''' Drops the cached options and tables, so that the next use reads them again.
    ''' </summary>
    Public Sub RefreshInPlace()
        SyncLock m_Tables
            m_Tables.Clear()
            m_Options = Nothing
        End SyncLock
    End Sub

#Region "Cached tables"

    Private Function GetTable(ByVal TableName As String, ByVal Sql As String) As DataTable
        SyncLock m_Tables
            Dim Table As DataTable = Nothing
            If Not m_Tables.TryGetValue(TableName, Table) Then
                Using cn As SqlConnection = m_CompanyConnectionInformation.OpenDBConnectionADODotNet()
                    Table = Common.ReturnDataTable(cn, Nothing, Sql, TableName, False)
                End Using
                m_Tables.Add(TableName, Table)
            End If
            Return Table
        End SyncLock
    End Function

    ''' <summary>
    ''' The first row whose column equals the value: GUIDs by value, text without regard to case.
    ''' Nothing when no row matches or the value is empty.
    ''' </summary>
    Private Shared Function FindRow(ByVal Table As DataTable, ByVal ColumnName As String, ByVal Value As Object) As DataRow
        If Value Is Nothing OrElse IsDBNull(Value) Then Return Nothing
        If Table.Columns(ColumnName).DataType Is GetType(Guid) Then
            Dim Key As Guid? = Common.ToNullableGuid(Value)
            If Not Key.HasValue Then Return Nothing
            Return Table.AsEnumerable().FirstOrDefault(Function(R) Not IsDBNull(R(ColumnName)) AndAlso CType(R(ColumnName), Guid) = Key.Value)
        End If
        Dim Text As String = CStr(Value).Trim()
        Return Table.AsEnumerable().FirstOrDefault(Function(R) String.Equals(Common.CStr2(R(ColumnName)).Trim(), Text, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function ColumnOf(ByVal Row As DataRow, ByVal ColumnName As String) As Object
        If Row Is Nothing Then Return Nothing
        Return Row(ColumnName)
    End Function

    Public ReadOnly Property Branch As DataTable
        Get
            Return GetTable("tbBranch", "SELECT * FROM tbBranch ORDER BY BranchID")
        End Get
    End Property

    Public ReadOnly Property Warehouse As DataTable
        Get
            Return GetTable("tbWarehouse", "SELECT * FROM tbWarehouse ORDER BY WarehouseID")
        End Get
    End Property

    Public ReadOnly Property WHLocation As DataTable
        Get
            Return GetTable("tbWHLocation", "SELECT * FROM tbWHLocation")
        End Get
    End Property

    Public ReadOnly Property TaxCode As DataTable
        Get
            Return GetTable("tbTaxCode", "SELECT * FROM tbTaxCode")
        End Get
    End Property

    Public ReadOnly Property TermsCode As DataTable
        Get
            Return GetTable("tbTermsCode", "SELECT * FROM tbTermsCode")
        End Get
    End Property

    Private ReadOnly Property SystemRow As DataRow
        Get
            Dim Table As DataTable = GetTable("tbSystem", "SELECT * FROM tbSystem")
            Return If(Table.Rows.Count > 0, Table.Rows(0), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' A column of the company record (tbSystem): Name, Address1, City, Phone, EIN...
    ''' </summary>
    Public ReadOnly Property SysTable(ByVal ColumnName As String) As Object
        Get
            Return ColumnOf(SystemRow, ColumnName)
        End Get
    End Property

    Public ReadOnly Property GUIDCompany As Guid
        Get
            Return Common.ToGuid(SysTable("GUID"))
        End Get
    End Property

    Public Function GetBranchRowFromGUIDBranch(ByVal GUIDBranch As Object) As DataRow
        Return FindRow(Branch, "GUIDBranch", GUIDBranch)
    End Function

    Public Function GetBranchIDFromGUIDBranch(ByVal GUIDBranch As Object) As String
        Return ColumnOf(GetBranchRowFromGUIDBranch(GUIDBranch), "BranchID")
    End Function

    Public Function GetGUIDBranchFromBranchID(ByVal BranchID As String) As Guid?
        Return Common.ToNullableGuid(ColumnOf(FindRow(Branch, "BranchID", BranchID), "GUIDBranch"))
    End Function

    Public Function GetBranchAddress(ByVal GUIDBranch As Object) As BranchAddress
        Dim Row As DataRow = GetBranchRowFromGUIDBranch(GUIDBranch)
        Return If(Row Is Nothing, Nothing, New BranchAddress(Row))
    End Function

    Public Function GetWarehouseRowFromGUIDWarehouse(ByVal GUIDWarehouse As Object) As DataRow
        Return FindRow(Warehouse, "GUIDWarehouse", GUIDWarehouse)
    End Function

    Public Function GetWarehouseRowFromWarehouseID(ByVal WarehouseID As String) As DataRow
        Return FindRow(Warehouse, "WarehouseID", WarehouseID)
    End Function

    Public Function GetWarehouseIDFromGUIDWarehouse(ByVal GUIDWarehouse As Object) As String
        Return ColumnOf(GetWarehouseRowFromGUIDWarehouse(GUIDWarehouse), "WarehouseID")
    End Function

    Public Function GetGUIDWarehouseFromWarehouseID(ByVal WarehouseID As String) As Guid?
        Return Common.ToNullableGuid(ColumnOf(GetWarehouseRowFromWarehouseID(WarehouseID), "GUIDWarehouse"))
    End Function

    Public Function GetWarehouseAddress(ByVal GUIDWarehouse As Object) As WarehouseAddress
        Dim Row As DataRow = GetWarehouseRowFromGUIDWarehouse(GUIDWarehouse)
        Return If(Row Is Nothing, Nothing, New WarehouseAddress(Row))
    End Function

    Public Function GetWHLocationDataRow(ByVal GUIDWHLocation As Object) As DataRow
        Return FindRow(WHLocation, "GUIDWHLocation", GUIDWHLocation)
    End Function

    ''' <summary>
    ''' The location of the warehouse whose Description is WHLocation. When there is none, Nothing,
    ''' or with ThrowIfNotFound a warning.
    ''' </summary>
    Public Function GetGUIDWHLocation(ByVal GUIDWarehouse As Object, ByVal WHLocation As String, Optional ByVal ThrowIfNotFound As Boolean = False) As Guid?
        Dim Warehouse As Guid? = Common.ToNullableGuid(GUIDWarehouse)
        If WHLocation = "" Then Return Nothing
        Dim Row As DataRow = Me.WHLocation.AsEnumerable().FirstOrDefault(
            Function(R) Warehouse.HasValue AndAlso Common.ToNullableGuid(R("GUIDWarehouse")) = Warehouse.Value AndAlso
                        String.Equals(Common.CStr2(R("Description")).Trim(), WHLocation.Trim(), StringComparison.OrdinalIgnoreCase))
        If Row Is Nothing Then
            If ThrowIfNotFound Then Throw New ACCTivateWarningException("Location '" & WHLocation & "' not found in warehouse '" & GetWarehouseIDFromGUIDWarehouse(GUIDWarehouse) & "'")
            Return Nothing
        End If
        Return CType(Row("GUIDWHLocation"), Guid)
    End Function

    ''' <summary>
    ''' Orders the locations of a warehouse into a walking route through its layout.
    ''' </summary>
    Public Function SortLocations(ByVal GUIDWarehouse As Guid, ByVal Locations As List(Of Guid), ByVal FixedCount As Integer, ByRef Length As Decimal, ByRef LengthUnit As String) As List(Of Guid)
        Dim Layout As New WarehouseLayout()
        Layout.FromWarehouse(Me, GUIDWarehouse)
        Return WarehouseLayoutCalculator.Sort(Layout, Locations, FixedCount, Length, LengthUnit)
    End Function

    Public Function GetTaxCodeFromGUIDTaxCode(ByVal GUIDTaxCode As Object) As DataRow
        Return FindRow(TaxCode, "GUIDTaxCode", GUIDTaxCode)
    End Function

    Public Function GetTaxCodeFromName(ByVal Name As String) As DataRow
        Return FindRow(TaxCode, "Name", Name)
    End Function

    Private ReadOnly Property TaxCategory As DataTable
        Get
            Return GetTable("tbTaxCategory", "SELECT * FROM tbTaxCategory")
        End Get
    End Property

    Public Function GetTaxCategoryFromTaxCategoryPK(ByVal TaxCategoryPK As Object) As DataRow
        Return FindRow(TaxCategory, Common.TaxCategoryPK, TaxCategoryPK)
    End Function

    Public Function GetTaxCategoryIDFromGUIDTaxCategory(ByVal GUIDTaxCategory As Object) As String
        Return ColumnOf(GetTaxCategoryFromTaxCategoryPK(GUIDTaxCategory), "TaxCatID")
    End Function

    Public Function GetGUIDTaxCategoryFromTaxCategoryID(ByVal TaxCategoryID As String) As Guid?
        Return Common.ToNullableGuid(ColumnOf(FindRow(TaxCategory, "TaxCatID", TaxCategoryID), Common.TaxCategoryPK))
    End Function

    Public Function GetTermsCodeFromTermsCodePK(ByVal TermsCodePK As Object) As DataRow
        Return FindRow(TermsCode, Common.TermsCodeCol, TermsCodePK)
    End Function

    Private ReadOnly Property Currency As DataTable
        Get
            Return GetTable("tbCurrency", "SELECT * FROM tbCurrency ORDER BY CurrencyCode")
        End Get
    End Property

    Public Function GetCurrencyFromGUIDCurrency(ByVal GUIDCurrency As Object) As DataRow
        Return FindRow(Currency, "GUIDCurrency", GUIDCurrency)
    End Function

    Public Function GetCurrencyFromCurrencyCode(ByVal CurrencyCode As String) As DataRow
        Return FindRow(Currency, "CurrencyCode", CurrencyCode)
    End Function

    ''' <summary>
    ''' The currency named by the Currency/HomeCurrency option, else the first active currency.
    ''' </summary>
    Public ReadOnly Property GUIDHomeCurrency As Guid
        Get
            Dim Home As DataRow = GetCurrencyFromGUIDCurrency(GetOptionStr("Currency", "HomeCurrency"))
            If Home Is Nothing Then Home = Currency.AsEnumerable().FirstOrDefault(Function(R) Common.CInt2(R("IsActive")) <> 0)
            Return Common.ToGuid(ColumnOf(Home, "GUIDCurrency"))
        End Get
    End Property

    Public ReadOnly Property HomeCurrencyCode As String
        Get
            Return ColumnOf(GetCurrencyFromGUIDCurrency(GUIDHomeCurrency), "CurrencyCode")
        End Get
    End Property

    ''' <summary>
    ''' More than one active currency.
    ''' </summary>
    Public ReadOnly Property IsMulticurrencyEnabled As Boolean
        Get
            Return Currency.AsEnumerable().Count(Function(R) Common.CInt2(R("IsActive")) <> 0) > 1
        End Get
    End Property

    Private ReadOnly Property OrderWorkFlowStatus As DataTable
        Get
            Return GetTable("tbOrderWorkFlowStatus", "SELECT * FROM tbOrderWorkFlowStatus")
        End Get
    End Property

    Public Function GetOrderWorkFlowStatusRowFromGUID(ByVal GUIDOrderWorkFlowStatus As Object) As DataRow
        Return FindRow(OrderWorkFlowStatus, "GUIDOrderWorkFlowStatus", GUIDOrderWorkFlowStatus)
    End Function

    Public Function GetOrderWorkFlowStatusRowFromAbbreviation(ByVal Abbreviation As String) As DataRow
        Return FindRow(OrderWorkFlowStatus, "Abbreviation", Abbreviation)
    End Function

    Public Function GetWorkFlowStatusFromGUIDOrderWorkFlowStatus(ByVal GUIDOrderWorkFlowStatus As Object) As String
        Return ColumnOf(GetOrderWorkFlowStatusRowFromGUID(GUIDOrderWorkFlowStatus), "WorkFlowStatus")
    End Function

    ''' <summary>
    ''' A default workflow status is kept as its GUID in an option.
    ''' </summary>
    Private Function WorkflowStatusOption(ByVal OptionGroup As String, ByVal OptionName As String) As String
        Dim Row As DataRow = GetOrderWorkFlowStatusRowFromGUID(GetOptionStr(OptionGroup, OptionName))
        Return If(Row Is Nothing, "", Common.ToStringGuid(Row("GUIDOrderWorkFlowStatus")))
    End Function

    Public ReadOnly Property DefaultWorkflowStatus As String
        Get
            Return WorkflowStatusOption("Inventory", "DefaultWorkFlowStatus")
        End Get
    End Property

    Public ReadOnly Property DefaultBookedWorkflowStatus As String
        Get
            Return WorkflowStatusOption("OrderProcessing", "DefaultBookedWorkflowStatus")
        End Get
    End Property

    Public ReadOnly Property DefaultRescheduledWorkflowStatus As String
        Get
            Return WorkflowStatusOption("OrderProcessing", "DefaultRescheduledWorkflowStatus")
        End Get
    End Property

    Public ReadOnly Property DefaultPackListPrintedWorkflowStatus As String
        Get
            Return WorkflowStatusOption("OrderProcessing", "DefaultPackListPrintedWorkflowStatus")
        End Get
    End Property

    Public Function GetPaymentMethodByGUIDPaymentMethod(ByVal GUIDPaymentMethod As Object) As DataRow
        Return FindRow(GetTable("tbPaymentMethod", "SELECT * FROM tbPaymentMethod"), "GUIDPaymentMethod", GUIDPaymentMethod)
    End Function

    Public Function GetShipViaRowFromShipVia(ByVal ShipVia As String) As DataRow
        Return FindRow(GetTable("tbShipVia", "SELECT * FROM tbShipVia"), "ShipVia", ShipVia)
    End Function

    ''' <summary>
    ''' The customer type ID of a customer type GUID; "" for none.
    ''' </summary>
    Public Function GetCustomerTypeFromGUIDCustomer(ByVal GUIDCustomerType As Object) As String
        Dim Row As DataRow = FindRow(GetTable("tbCustomerTypeInfo", "SELECT * FROM tbCustomerTypeInfo"), Common.CustomerTypePK, GUIDCustomerType)
        Return If(Row Is Nothing, "", Row("CustomerType") & "")
    End Function

    ''' <summary>
    ''' The country whose ISO codes, FIPS code or names match the value.
    ''' </summary>
    Public Function GetCountryChoiceRow(ByVal Country As String) As DataRow
        Dim Countries As DataTable = GetTable("tbAddrCountries", "SELECT * FROM tbAddrCountries")
        For Each ColumnName As String In {"CountryISO2", "CountryISO3", "CountryFIPS", "Country", "ShortName", "LongName"}
            If Not Countries.Columns.Contains(ColumnName) Then Continue For
            Dim Row As DataRow = FindRow(Countries, ColumnName, Country)
            If Row IsNot Nothing Then Return Row
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The carrier whose code or description is the text, else DefaultValue.
    ''' </summary>
    Public Function ConvertCarrier(ByVal Text As String, ByVal DefaultValue As String) As String
        Dim Carriers As DataTable = GetTable("tbCarrier", "SELECT * FROM tbCarrier")
        Dim Row As DataRow = If(FindRow(Carriers, "Carrier", Text), FindRow(Carriers, "Description", Text))
        Return If(Row Is Nothing, DefaultValue, Common.CStr2(Row("Carrier")))
    End Function

    ''' <summary>
    ''' The service of the carrier (any carrier when Carrier is empty) whose code or description is
    ''' the text, else DefaultValue.
    ''' </summary>
    Public Function ConvertCarrierService(ByVal Carrier As String, ByVal Text As String, ByVal DefaultValue As String) As String
        Dim Services As DataTable = GetTable("tbCarrierService", "SELECT * FROM tbCarrierService")
        For Each ColumnName As String In {"CarrierService", "Description"}
            Dim Row As DataRow = Services.AsEnumerable().FirstOrDefault(
                Function(R) (Carrier = "" OrElse String.Equals(Common.CStr2(R("Carrier")), Carrier, StringComparison.OrdinalIgnoreCase)) AndAlso
                            String.Equals(Common.CStr2(R(ColumnName)).Trim(), Text.Trim(), StringComparison.OrdinalIgnoreCase))
            If Row IsNot Nothing Then Return Common.CStr2(Row("CarrierService"))
        Next
        Return DefaultValue
    End Function

#End Region

#Region "Custom fields"

    Private ReadOnly Property CustomField As DataTable
        Get
            Return GetTable("tbCustomField", "SELECT * FROM tbCustomField ORDER BY Sequence")
        End Get
    End Property

    ''' <summary>
    ''' Adds a column "_FieldName" for each custom field of the table (TableName, or the table's
    ''' own name when empty) that it does not have yet; check boxes hold Boolean, the rest text.
    ''' </summary>
    Public Sub AddCustomFields(ByVal Table As DataTable, Optional ByVal TableName As String = "")
        If TableName = "" Then TableName = Table.TableName
        For Each Row As DataRow In CustomField.Rows
            If Not String.Equals(Common.CStr2(Row("TableName")), TableName, StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim ColumnName As String = "_" & Common.CStr2(Row("FieldName"))
            If Table.Columns.Contains(ColumnName) Then Continue For
            Table.Columns.Add(ColumnName, If(String.Equals(Common.CStr2(Row("FieldType")), "checkbox", StringComparison.OrdinalIgnoreCase), GetType(Boolean), GetType(String)))
        Next
    End Sub

    ''' <summary>
    ''' The label of a custom field column, else the column name made readable.
    ''' </summary>
    Public Function GenerateFriendlyName(ByVal TableName As String, ByVal FieldName As String) As String
        If FieldName.StartsWith("_") Then
            Dim Row As DataRow = CustomField.AsEnumerable().FirstOrDefault(
                Function(R) String.Equals(Common.CStr2(R("TableName")), TableName, StringComparison.OrdinalIgnoreCase) AndAlso
                            String.Equals(Common.CStr2(R("FieldName")), FieldName.Substring(1), StringComparison.OrdinalIgnoreCase))
            If Row IsNot Nothing AndAlso Common.CStr2(Row("Label")) <> "" Then Return Common.CStr2(Row("Label"))
        End If
        Return Common.GenerateFriendlyName(FieldName)
    End Function

#End Region

#Region "Options"

    Private ReadOnly Property Options As DataTable
        Get
            SyncLock m_Tables
                If m_Options Is Nothing Then
                    m_Options = m_CompanyConnectionInformation.GetAllOptions().Tables("Options")
                End If
                Return m_Options
            End SyncLock
        End Get
    End Property

    Private Function FindOption(ByVal OptionGroup As String, ByVal OptionName As String) As DataRow
        Return Options.AsEnumerable().FirstOrDefault(
            Function(R) String.Equals(Common.CStr2(R("OptionGroup")), OptionGroup, StringComparison.OrdinalIgnoreCase) AndAlso
                        String.Equals(Common.CStr2(R("Option")), OptionName, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' The option's text; "" when it is missing or NULL.
    ''' </summary>
    Public Function GetOptionStr(ByVal OptionGroup As String, ByVal OptionName As String) As String
        Return Common.CStr2(ColumnOf(FindOption(OptionGroup, OptionName), "Value"))
    End Function

    ''' <summary>
    ''' With Refresh the options are read again from the database first, so a value that another
    ''' workstation saved since (such as a renewed token) is seen.
    ''' </summary>
    Public Function GetOptionStr(ByVal OptionGroup As String, ByVal OptionName As String, ByVal Refresh As Boolean) As String
        If Refresh Then m_Options = Nothing
        Return GetOptionStr(OptionGroup, OptionName)
    End Function

    ''' <summary>
    ''' True with the option's text in Value when the option is there; False when it is missing.
    ''' </summary>
    Public Function GetOptionStr(ByVal OptionGroup As String, ByVal OptionName As String, ByRef Value As String) As Boolean
        Value = GetOptionStr(OptionGroup, OptionName)
        Return FindOption(OptionGroup, OptionName) IsNot Nothing
    End Function

    ''' <summary>
    ''' "true"/"false" in any case, else a number that is not 0; a missing option is False.
    ''' </summary>
    Public Function GetOptionBool(ByVal OptionGroup As String, ByVal OptionName As String) As Boolean
        Dim Value As String = GetOptionStr(OptionGroup, OptionName).Trim()
        If String.Equals(Value, "true", StringComparison.OrdinalIgnoreCase) Then Return True
        If String.Equals(Value, "false", StringComparison.OrdinalIgnoreCase) Then Return False
        Return Val(Value) <> 0
    End Function

    ''' <summary>
    ''' DefaultValue is returned when the option is missing or empty.
    ''' </summary>
    Public Function GetOptionBool(ByVal OptionGroup As String, ByVal OptionName As String, ByVal DefaultValue As Boolean) As Boolean
        If GetOptionStr(OptionGroup, OptionName).Trim() = "" Then Return DefaultValue
        Return GetOptionBool(OptionGroup, OptionName)
    End Function

    Public Function GetOptionInt(ByVal OptionGroup As String, ByVal OptionName As String, ByVal DefaultValue As Integer) As Integer
        Dim Value As Integer
        If Integer.TryParse(GetOptionStr(OptionGroup, OptionName).Trim(), Value) Then Return Value
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Writes the option to the database and to the options this Company holds.
    ''' </summary>
    Public Sub SetOption(ByVal OptionGroup As String, ByVal OptionName As String, ByVal Value As String)
        m_CompanyConnectionInformation.SetOption(OptionGroup, OptionName, Value)
        SyncLock m_Tables
            If m_Options Is Nothing Then Return
            Dim Row As DataRow = FindOption(OptionGroup, OptionName)
            If Row Is Nothing Then
                Row = m_Options.NewRow()
                Row("OptionGroup") = OptionGroup
                Row("Option") = OptionName
                m_Options.Rows.Add(Row)
            End If
            Row("Value") = If(Value, "")
        End SyncLock
    End Sub

    ''' <summary>
    ''' US, CA, UK or AU; US when the System/CountryEdition option is not set.
    ''' </summary>
    Public ReadOnly Property CountryEdition As String
        Get
            Dim Edition As String = GetOptionStr("System", "CountryEdition").Trim().ToUpperInvariant()
            Return If(Edition = "", "US", Edition)
        End Get
    End Property

    ''' <summary>
    ''' Every edition other than the US one taxes by VAT/GST.
    ''' </summary>
    Public ReadOnly Property IsVAT As Boolean
        Get
            Return CountryEdition <> "US"
        End Get
    End Property

    ''' <summary>
    ''' Multiple bin locations need both the option and the location tracking licence.
    ''' </summary>
    Public ReadOnly Property IsMultipleBinLocationsEnabled As Boolean
        Get
            Return GetOptionBool("Inventory", "MultipleBinLocations") AndAlso Application.IsAuthorized(LicenseOption.Inventory_LocationTracking)
        End Get
    End Property

    Public ReadOnly Property IsAdvancedPickingEnabled As Boolean
        Get
            Return GetOptionBool("OrderProcessing", "AdvancedPicking") AndAlso IsMultipleBinLocationsEnabled
        End Get
    End Property

    Public Function GetMaxDecimalsForCosts() As Integer
        Return GetOptionInt("Inventory", "CostDecimalPlaces", 4)
    End Function

    Public Function GetCalculatedPriceDecimalPlaces() As Integer
        Return GetOptionInt("OrderProcessing", "PriceDecimalPlaces", 2)
    End Function

    Public Function RoundPrice(ByVal Price As Decimal) As Decimal
        Return Common.SymArithRound(Price, GetCalculatedPriceDecimalPlaces())
    End Function

    Public Function GetDefaultStockingUnit() As String
        Dim Unit As String = GetOptionStr("Inventory", "DefaultStockingUnit")
        Return If(Unit = "", "Each", Unit)
    End Function

    ''' <summary>
    ''' The fiscal year (named by the calendar year in which it ends), the period within it
    ''' (1 to 12) and the month's name, for a fiscal year that starts in the month
    ''' tbSystem.FirstMonthFiscalYear (January when 0).
    ''' </summary>
    Public Sub GetAccountingPeriod(ByVal TransactionDate As Date, ByRef FiscalYear As Integer, ByRef Period As Integer, ByRef Description As String)
        Dim FirstMonth As Integer = Common.CInt2(SysTable("FirstMonthFiscalYear"))
        If FirstMonth < 1 OrElse FirstMonth > 12 Then FirstMonth = 1
        Period = ((TransactionDate.Month - FirstMonth + 12) Mod 12) + 1
        FiscalYear = If(FirstMonth = 1 OrElse TransactionDate.Month < FirstMonth, TransactionDate.Year, TransactionDate.Year + 1)
        Description = MonthName(TransactionDate.Month) & " " & TransactionDate.Year
    End Sub

    Public Property IntuitPaymentsAccessToken As String Implements ICompany.IntuitPaymentsAccessToken
        Get
            Return m_IntuitPaymentsAccessToken
        End Get
        Set(ByVal Value As String)
            m_IntuitPaymentsAccessToken = Value
        End Set
    End Property

    Public ReadOnly Property ReportDirectory As String
        Get
            Return IO.Path.Combine(Application.Configuration.GetACCTivatePath(), "Reports")
        End Get
    End Property

#End Region

#Region "Credit card numbers"

    ''' <summary>
    ''' Card numbers are stored encrypted with a key made from the company's GUID.
    ''' </summary>
    Private Function CreditCardKey() As Byte()
        Dim Key As Byte() = Nothing
        Common.ComputeCCNumKey(GUIDCompany.ToString(), Key)
        Return Key
    End Function

    Public Function EncryptCreditCardNumber(ByVal Number As String) As String
        If Number = "" Then Return ""
        Return MD5Crypt.Encrypt(CreditCardKey(), System.Text.Encoding.ASCII.GetBytes(Number))
    End Function

    Public Function DecryptCreditCardNumber(ByVal Encrypted As String) As String
        If Encrypted = "" Then Return ""
        Return System.Text.Encoding.ASCII.GetString(MD5Crypt.DecryptAsBinary(CreditCardKey(), Encrypted))
    End Function

#End Region

End Class

End Namespace
