' Wraps one row of the tbProduct table in typed properties and builds the SQL text and commands
' used to read and write such rows. A row comes from NewTable, which builds the column schema in
' memory with defaults, or from a database query through the Open helpers, which hand generated
' Select text to Connections. Each wrapper holds its DataRow in m__Row, and every property reads
' or writes one column of that row directly. String setters cut values to fixed lengths, GUID
' columns are converted between text and Guid form, and numeric and date values pass through
' helper checks before being stored. Update commands are produced per row by SQLModifyGenerator
' and keyed on the row's GUIDProduct value, so that value decides which database row a command
' targets.
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel


Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbProductDataRow
	Inherits TableRow

	''' <summary>
	''' Select list for the Columns argument of the Open methods. It names every column NewTable
	''' defines except Note, PONote, TechSpec, WebAddress and ProductPicture, the free text and
	''' picture columns whose setters apply no length cut. A row loaded with this list lacks those
	''' five columns, so using the matching properties on it fails with the DataRow indexer's
	''' missing-column error.
	''' </summary>
	Public Const SmallColumns = "[ProductID], [ItemKey], [SalesGUIDTaxCode], [PurchaseGUIDTaxCode], [TaxByCategory], " & _
		"[GUIDTaxCategory], [TaxInPrice], [AllowOverride], [AllowZero], [CommissionType], " & _
		"[CommPct], [CommAmt], [Unit], [Weight], [Length], " & _
		"[VariableWeight], [VariableLength], [Specification], [ProductPriceCategory], [PriceByCategory], " & _
		"[GUIDProductClass], [LeadTime], [SalesCategory], [Discontinued], [CostMethod], " & _
		"[ProductType], [InventoryControlType], [AssemblyType], [CountCycle], [CreatedBy], " & _
		"[CreatedDate], [UpdatedBy], [UpdatedDate], [Status], [Popup], " & _
		"[POPopup], [Color], [Height], [Size], [VariableHeight], " & _
		"[VariableVolume], [VariableWidth], [Volume], [Width], [AltDescription], " & _
		"[Description], [GUIDProduct], [NotForResale], [MaintainInventoryType], [AvailOnWeb], " & _
		"[ShipCompleteLots], [AltWeight], [AltLength], [AltHeight], [AltWidth], " & _
		"[AltVolume], [AltUnitsPerPalletLayer], [PalletLayers], [InnerPackQty], [OuterPackQty], " & _
		"[Discountable], [SalesUnit], [PurchaseUnit], [PackageUnit], [LandedCostFactor]"


	''' <summary>
	''' Name given to every DataTable built here and passed to each ReturnDataTable and
	''' ReturnDataRow call, to the update generator and to the numeric and date helpers.
	''' </summary>
	Private Const TABLE_NAME As String = "tbProduct"


	''' <summary>
	''' Builds an empty tbProduct table in code, so new rows can be made without a database round
	''' trip. Columns given a DefaultValue start filled in a new row: ProductID is empty text, most
	''' flags are False while Status and Discountable are True, GUIDProduct is Guid.Empty and
	''' MaintainInventoryType is 0. Every other column starts as DBNull. The column names here must
	''' match the names the properties index, or those properties fail on rows from this table.
	''' </summary>
	Public Shared Function NewTable() As DataTable
		Dim Result As New DataTable(TABLE_NAME)

		Result.Columns.Add("ProductID", GetType(String))
		Result.Columns("ProductID").DefaultValue = ""

		Result.Columns.Add("ItemKey", GetType(Integer))
		Result.Columns.Add("SalesGUIDTaxCode", GetType(Guid))
		Result.Columns.Add("PurchaseGUIDTaxCode", GetType(Guid))
		Result.Columns.Add("TaxByCategory", GetType(Boolean))
		Result.Columns("TaxByCategory").DefaultValue = False
		Result.Columns.Add("GUIDTaxCategory", GetType(Guid))
		Result.Columns.Add("TaxInPrice", GetType(Boolean))
		Result.Columns("TaxInPrice").DefaultValue = False
		Result.Columns.Add("AllowOverride", GetType(Boolean))
		Result.Columns("AllowOverride").DefaultValue = False
		Result.Columns.Add("AllowZero", GetType(Boolean))
		Result.Columns("AllowZero").DefaultValue = False
		Result.Columns.Add("CommissionType", GetType(Integer))
		Result.Columns.Add("CommPct", GetType(Decimal))
		Result.Columns.Add("CommAmt", GetType(Decimal))
		Result.Columns.Add("Unit", GetType(String))
		Result.Columns.Add("Weight", GetType(Decimal))
		Result.Columns.Add("Length", GetType(Decimal))
		Result.Columns.Add("VariableWeight", GetType(Boolean))
		Result.Columns("VariableWeight").DefaultValue = False
		Result.Columns.Add("VariableLength", GetType(Boolean))
		Result.Columns("VariableLength").DefaultValue = False
		Result.Columns.Add("Specification", GetType(String))
		Result.Columns.Add("ProductPriceCategory", GetType(String))
		Result.Columns.Add("PriceByCategory", GetType(Boolean))
		Result.Columns("PriceByCategory").DefaultValue = False
		Result.Columns.Add("GUIDProductClass", GetType(Guid))
		Result.Columns.Add("LeadTime", GetType(Integer))
		Result.Columns.Add("SalesCategory", GetType(String))
		Result.Columns.Add("Discontinued", GetType(Boolean))
		Result.Columns("Discontinued").DefaultValue = False
		Result.Columns.Add("CostMethod", GetType(String))
		Result.Columns.Add("ProductType", GetType(String))
		Result.Columns.Add("InventoryControlType", GetType(String))
		Result.Columns.Add("AssemblyType", GetType(String))
		Result.Columns.Add("CountCycle", GetType(String))
		Result.Columns.Add("CreatedBy", GetType(String))
		Result.Columns.Add("CreatedDate", GetType(Date))
		Result.Columns.Add("UpdatedBy", GetType(String))
		Result.Columns.Add("UpdatedDate", GetType(Date))
		Result.Columns.Add("Status", GetType(Boolean))
		' Status and, further down, Discountable are the only flags defaulting to True, so a new
		' row has both set before the caller touches them.
		Result.Columns("Status").DefaultValue = True
		Result.Columns.Add("Note", GetType(String))
		Result.Columns.Add("Popup", GetType(Boolean))
		Result.Columns("Popup").DefaultValue = False
		Result.Columns.Add("PONote", GetType(String))
		Result.Columns.Add("POPopup", GetType(Boolean))
		Result.Columns("POPopup").DefaultValue = False
		Result.Columns.Add("Color", GetType(String))
		Result.Columns.Add("Height", GetType(Decimal))
		Result.Columns.Add("Size", GetType(String))
		Result.Columns.Add("VariableHeight", GetType(Boolean))
		Result.Columns("VariableHeight").DefaultValue = False
		Result.Columns.Add("VariableVolume", GetType(Boolean))
		Result.Columns("VariableVolume").DefaultValue = False
		Result.Columns.Add("VariableWidth", GetType(Boolean))
		Result.Columns("VariableWidth").DefaultValue = False
		Result.Columns.Add("Volume", GetType(Decimal))
		Result.Columns.Add("Width", GetType(Decimal))
		Result.Columns.Add("TechSpec", GetType(String))
		Result.Columns.Add("WebAddress", GetType(String))
		Result.Columns.Add("AltDescription", GetType(String))
		Result.Columns.Add("Description", GetType(String))
		Result.Columns.Add("GUIDProduct", GetType(Guid))
		' With Guid.Empty as the default, a new row's key reads back as the converted empty GUID
		' until one is assigned, and an update generated before then is keyed on that empty value.
		Result.Columns("GUIDProduct").DefaultValue = Guid.Empty
		Result.Columns.Add("NotForResale", GetType(Boolean))
		Result.Columns("NotForResale").DefaultValue = False
		Result.Columns.Add("MaintainInventoryType", GetType(Integer))
		Result.Columns("MaintainInventoryType").DefaultValue = 0
		Result.Columns.Add("AvailOnWeb", GetType(Boolean))
		Result.Columns("AvailOnWeb").DefaultValue = False
		' Binary column with no default, so new rows hold DBNull here.
		Result.Columns.Add("ProductPicture", GetType(Byte()))
		Result.Columns.Add("ShipCompleteLots", GetType(Boolean))
		Result.Columns("ShipCompleteLots").DefaultValue = False
		Result.Columns.Add("AltWeight", GetType(Decimal))
		Result.Columns.Add("AltLength", GetType(Decimal))
		Result.Columns.Add("AltHeight", GetType(Decimal))
		Result.Columns.Add("AltWidth", GetType(Decimal))
		Result.Columns.Add("AltVolume", GetType(Decimal))
		Result.Columns.Add("AltUnitsPerPalletLayer", GetType(Decimal))
		Result.Columns.Add("PalletLayers", GetType(Decimal))
		Result.Columns.Add("InnerPackQty", GetType(Decimal))
		Result.Columns.Add("OuterPackQty", GetType(Decimal))
		Result.Columns.Add("Discountable", GetType(Boolean))
		Result.Columns("Discountable").DefaultValue = True
		Result.Columns.Add("SalesUnit", GetType(String))
		Result.Columns.Add("PurchaseUnit", GetType(String))
		Result.Columns.Add("PackageUnit", GetType(String))
		Result.Columns.Add("LandedCostFactor", GetType(Decimal))
		Return Result
	End Function


	''' <summary>
	''' Takes the schema from the database instead of from code: the condition 1 = 0 matches no row,
	''' so the returned table carries the live columns of tbProduct and has zero rows.
	''' </summary>
	Public Shared Function NewTable(Session As Session) As DataTable
		Return Session.Connections.ReturnDataTable("SELECT * FROM [tbProduct] WHERE 1 = 0", TABLE_NAME, False)
	End Function


	''' <summary>
	''' Each call makes its own one-row table, so the instance owns a new row filled with the
	''' NewTable defaults. Adding the row to the table at once gives it the Added state instead of
	''' leaving it Detached.
	''' </summary>
	Public Sub New()
		Dim Table As DataTable = NewTable()
		m__Row = Table.NewRow()
		Table.Rows.Add(m__Row)
	End Sub


	''' <summary>
	''' Appends a new row to the caller's table, which must contain the columns the properties use;
	''' a table from either NewTable overload fits. The instance and the table then share that row.
	''' </summary>
	Public Sub New(Table As DataTable)
		m__Row = Table.NewRow()
		Table.Rows.Add(m__Row)
	End Sub


	''' <summary>
	''' Wraps an existing row by reference, so property writes change the caller's row and the table
	''' it belongs to.
	''' </summary>
	Public Sub New(Row As DataRow)
		m__Row = Row
	End Sub


	''' <summary>
	''' Builds the command for this instance's row through SQLModifyGenerator. The where clause is
	''' [GUIDProduct] joined to the SQLIsEqualTo text for the row's current GUIDProduct value, so
	''' the key is read at call time, and AcceptChanges is passed on as given.
	''' </summary>
	Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As SqlCommand
		Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDProduct]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDProduct")), AcceptChanges)
	End Function


	''' <summary>
	''' Same as GenerateUpdateStatement but for a bare DataRow, so table rows can be handled without
	''' wrapping them; the row must have a GUIDProduct column.
	''' </summary>
	Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As SqlCommand
		Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDProduct]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDProduct")), AcceptChanges)
	End Function


	''' <summary>
	''' Appends one command per row of Table to Statements, in row order, and skips rows for which
	''' the generator returns Nothing. Statements is not cleared first, so commands are added after
	''' any already present, and an empty table adds nothing.
	''' </summary>
	Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)
		For Each Row As DataRow In Table.Rows
			Dim Generated As SqlCommand = GenerateUpdateStatementForRow(Row, AcceptChanges)
			If Generated IsNot Nothing Then
				Statements.Add(Generated)
			End If
		Next
	End Sub


	''' <summary>
	''' Wraps every row of Table, in order, in its own instance that shares the row; an empty table
	''' yields an empty collection. Rows added to Table afterwards do not appear in the collection.
	''' </summary>
	Public Shared Function CollectionFromTable(Table As DataTable) As ObservableCollection(Of tbProductDataRow)
		Dim Result As ObservableCollection(Of tbProductDataRow) = New ObservableCollection(Of tbProductDataRow)()
		For Each Row As DataRow In Table.Rows
			Result.Add(New tbProductDataRow(Row))
		Next
		Return Result
	End Function


	''' <summary>
	''' Passes Nothing through, so the OpenBy methods return Nothing instead of a wrapper when the
	''' lookup yields no row.
	''' </summary>
	Public Shared Function FromDataRow(Row As DataRow) As tbProductDataRow
		If Row Is Nothing Then Return Nothing
		Return New tbProductDataRow(Row)
	End Function


	''' <summary>
	''' Makes a new in-memory row with the NewTable defaults and sets only its key; nothing is read
	''' from the database here. The key text goes through the GUIDProduct setter, which converts it
	''' to a Guid.
	''' </summary>
	Public Sub New(Connections As Connections, GUIDProduct As String)
		Me.New()
		Me.GUIDProduct = GUIDProduct
	End Sub


	''' <summary>
	''' Loads all columns, since Columns is "*", for the product with this GUIDProduct and wraps the
	''' row, or returns Nothing when no row comes back.
	''' </summary>
	Public Shared Function OpenByGUIDProduct(Connections As Connections, GUIDProduct As String) As tbProductDataRow
		Return FromDataRow(OpenDataRowByGUIDProduct(Connections, "*", GUIDProduct))
	End Function


	''' <summary>
	''' Returns the single row that ReturnDataRow gives for the generated query; Columns may be "*"
	''' or SmallColumns.
	''' </summary>
	Public Shared Function OpenDataRowByGUIDProduct(Connections As Connections, Columns As String, GUIDProduct As String) As DataRow
		Return Connections.ReturnDataRow(GetOpenByGUIDProductQuery(Connections, Columns, GUIDProduct), TABLE_NAME)
	End Function


	''' <summary>
	''' Returns the matching rows as a table, the form CollectionFromTable and
	''' GenerateUpdateStatementsForTable take.
	''' </summary>
	Public Shared Function OpenDataTableByGUIDProduct(Connections As Connections, Columns As String, GUIDProduct As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByGUIDProductQuery(Connections, Columns, GUIDProduct), TABLE_NAME, False)
	End Function


	''' <summary>
	''' Builds the query by concatenation: Columns is inserted as given, then the column name is
	''' joined to the SQLIsEqualTo text for the value. With Columns "*" the text begins "Select *
	''' From [tbProduct] Where [GUIDProduct]" and ends with that comparison. Every other GetOpenBy
	''' query below follows this pattern with its own column.
	''' </summary>
	Public Shared Function GetOpenByGUIDProductQuery(Connections As Connections, Columns As String, GUIDProduct As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & ""
	End Function


	''' <summary>
	''' Same pattern keyed on CountCycle, a value many products can share, so only the table form is
	''' given for it.
	''' </summary>
	Public Shared Function OpenDataTableByCountCycle(Connections As Connections, Columns As String, CountCycle As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByCountCycleQuery(Connections, Columns, CountCycle), TABLE_NAME, False)
	End Function


	Public Shared Function GetOpenByCountCycleQuery(Connections As Connections, Columns As String, CountCycle As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [CountCycle]" & SQLIsEqualTo(CountCycle) & ""
	End Function


	''' <summary>
	''' The class key is taken as text and handed to SQLIsEqualTo as text, although the column
	''' itself holds a Guid.
	''' </summary>
	Public Shared Function OpenDataTableByGUIDProductClass(Connections As Connections, Columns As String, GUIDProductClass As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByGUIDProductClassQuery(Connections, Columns, GUIDProductClass), TABLE_NAME, False)
	End Function


	Public Shared Function GetOpenByGUIDProductClassQuery(Connections As Connections, Columns As String, GUIDProductClass As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [GUIDProductClass]" & SQLIsEqualTo(GUIDProductClass) & ""
	End Function


	''' <summary>
	''' ProductID is the only key besides GUIDProduct with a lookup that returns a wrapped single
	''' row.
	''' </summary>
	Public Shared Function OpenByProductID(Connections As Connections, ProductID As String) As tbProductDataRow
		Return FromDataRow(OpenDataRowByProductID(Connections, "*", ProductID))
	End Function


	Public Shared Function OpenDataRowByProductID(Connections As Connections, Columns As String, ProductID As String) As DataRow
		Return Connections.ReturnDataRow(GetOpenByProductIDQuery(Connections, Columns, ProductID), TABLE_NAME)
	End Function


	Public Shared Function OpenDataTableByProductID(Connections As Connections, Columns As String, ProductID As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByProductIDQuery(Connections, Columns, ProductID), TABLE_NAME, False)
	End Function


	''' <summary>
	''' For example, Columns SmallColumns and ProductID "A100" give "Select " plus that column list
	''' plus " From [tbProduct] Where [ProductID]" plus the SQLIsEqualTo text for "A100".
	''' </summary>
	Public Shared Function GetOpenByProductIDQuery(Connections As Connections, Columns As String, ProductID As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [ProductID]" & SQLIsEqualTo(ProductID) & ""
	End Function


	Public Shared Function OpenDataTableBySalesCategory(Connections As Connections, Columns As String, SalesCategory As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenBySalesCategoryQuery(Connections, Columns, SalesCategory), TABLE_NAME, False)
	End Function


	Public Shared Function GetOpenBySalesCategoryQuery(Connections As Connections, Columns As String, SalesCategory As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [SalesCategory]" & SQLIsEqualTo(SalesCategory) & ""
	End Function


	Public Shared Function OpenDataTableBySpecification(Connections As Connections, Columns As String, Specification As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenBySpecificationQuery(Connections, Columns, Specification), TABLE_NAME, False)
	End Function


	Public Shared Function GetOpenBySpecificationQuery(Connections As Connections, Columns As String, Specification As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [Specification]" & SQLIsEqualTo(Specification) & ""
	End Function


	Public Shared Function OpenDataTableByGUIDTaxCategory(Connections As Connections, Columns As String, GUIDTaxCategory As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByGUIDTaxCategoryQuery(Connections, Columns, GUIDTaxCategory), TABLE_NAME, False)
	End Function


	Public Shared Function GetOpenByGUIDTaxCategoryQuery(Connections As Connections, Columns As String, GUIDTaxCategory As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [GUIDTaxCategory]" & SQLIsEqualTo(GUIDTaxCategory) & ""
	End Function


	Public Shared Function OpenDataTableByProductPriceCategory(Connections As Connections, Columns As String, ProductPriceCategory As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByProductPriceCategoryQuery(Connections, Columns, ProductPriceCategory), TABLE_NAME, False)
	End Function


	Public Shared Function GetOpenByProductPriceCategoryQuery(Connections As Connections, Columns As String, ProductPriceCategory As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [ProductPriceCategory]" & SQLIsEqualTo(ProductPriceCategory) & ""
	End Function


	Public Shared Function OpenDataTableByProductType(Connections As Connections, Columns As String, ProductType As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByProductTypeQuery(Connections, Columns, ProductType), TABLE_NAME, False)
	End Function


	Public Shared Function GetOpenByProductTypeQuery(Connections As Connections, Columns As String, ProductType As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [ProductType]" & SQLIsEqualTo(ProductType) & ""
	End Function


	''' <summary>
	''' The one single-column lookup taking a number: MaintainInventoryType is passed to
	''' SQLIsEqualTo as an Integer, not as text.
	''' </summary>
	Public Shared Function OpenDataTableByMaintainInventoryType(Connections As Connections, Columns As String, MaintainInventoryType As Integer) As DataTable
		Return Connections.ReturnDataTable(GetOpenByMaintainInventoryTypeQuery(Connections, Columns, MaintainInventoryType), TABLE_NAME, False)
	End Function


	Public Shared Function GetOpenByMaintainInventoryTypeQuery(Connections As Connections, Columns As String, MaintainInventoryType As Integer) As String
		Return "Select " & Columns & " From [tbProduct] Where [MaintainInventoryType]" & SQLIsEqualTo(MaintainInventoryType) & ""
	End Function


	Public Shared Function OpenDataTableByAssemblyType(Connections As Connections, Columns As String, AssemblyType As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByAssemblyTypeQuery(Connections, Columns, AssemblyType), TABLE_NAME, False)
	End Function


	Public Shared Function GetOpenByAssemblyTypeQuery(Connections As Connections, Columns As String, AssemblyType As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [AssemblyType]" & SQLIsEqualTo(AssemblyType) & ""
	End Function


	Public Shared Function OpenDataTableByMaintainInventoryTypeGUIDProduct(Connections As Connections, Columns As String, MaintainInventoryType As Integer, GUIDProduct As String) As DataTable
		Return Connections.ReturnDataTable(GetOpenByMaintainInventoryTypeGUIDProductQuery(Connections, Columns, MaintainInventoryType, GUIDProduct), TABLE_NAME, False)
	End Function


	''' <summary>
	''' Joins two comparisons with And, so only rows matching both the MaintainInventoryType and the
	''' GUIDProduct are selected.
	''' </summary>
	Public Shared Function GetOpenByMaintainInventoryTypeGUIDProductQuery(Connections As Connections, Columns As String, MaintainInventoryType As Integer, GUIDProduct As String) As String
		Return "Select " & Columns & " From [tbProduct] Where [MaintainInventoryType]" & SQLIsEqualTo(MaintainInventoryType) & " And [GUIDProduct]" & SQLIsEqualTo(GUIDProduct) & ""
	End Function


	''' <summary>
	''' String getters prefix "" so a DBNull column reads as empty text. The setter keeps at most 30
	''' characters through Left, so a 35-character value stores its first 30, and Nothing is stored
	''' as empty text.
	''' </summary>
	Public Overridable Property ProductID As String
		Get
			Return "" & m__Row("ProductID")
		End Get
		Set(value As String)
			m__Row("ProductID") = Left(value, 30)
		End Set
	End Property


	''' <summary>
	''' Numeric columns are exposed as Object: the getter returns whatever NothingIfNull makes of
	''' the stored value, and the setter stores the result of NumericOrEmpty, which is given the
	''' table and column name along with the value.
	''' </summary>
	Public Overridable Property ItemKey As Object
		Get
			Return NothingIfNull(m__Row("ItemKey"))
		End Get
		Set(value As Object)
			m__Row("ItemKey") = NumericOrEmpty(value, TABLE_NAME, "ItemKey")
		End Set
	End Property


	''' <summary>
	''' GUID columns are read and written as text. The setter converts the text with ToAdoDotNetGuid
	''' before storing it in the Guid column, and the getter turns the stored value back into text
	''' with ToAdodbGuid, prefixed with "" so a null result reads as empty.
	''' </summary>
	Public Overridable Property SalesGUIDTaxCode As String
		Get
			Return "" & ToAdodbGuid(m__Row("SalesGUIDTaxCode"))
		End Get
		Set(value As String)
			m__Row("SalesGUIDTaxCode") = ToAdoDotNetGuid(value)
		End Set
	End Property


	Public Overridable Property PurchaseGUIDTaxCode As String
		Get
			Return "" & ToAdodbGuid(m__Row("PurchaseGUIDTaxCode"))
		End Get
		Set(value As String)
			m__Row("PurchaseGUIDTaxCode") = ToAdoDotNetGuid(value)
		End Set
	End Property


	''' <summary>
	''' Boolean getters convert the NothingIfNull result to Boolean, and a Nothing result converts
	''' to False; the setter stores the value as given.
	''' </summary>
	Public Overridable Property TaxByCategory As Boolean
		Get
			Return NothingIfNull(m__Row("TaxByCategory"))
		End Get
		Set(value As Boolean)
			m__Row("TaxByCategory") = value
		End Set
	End Property


	Public Overridable Property GUIDTaxCategory As String
		Get
			Return "" & ToAdodbGuid(m__Row("GUIDTaxCategory"))
		End Get
		Set(value As String)
			m__Row("GUIDTaxCategory") = ToAdoDotNetGuid(value)
		End Set
	End Property


	Public Overridable Property TaxInPrice As Boolean
		Get
			Return NothingIfNull(m__Row("TaxInPrice"))
		End Get
		Set(value As Boolean)
			m__Row("TaxInPrice") = value
		End Set
	End Property


	Public Overridable Property AllowOverride As Boolean
		Get
			Return NothingIfNull(m__Row("AllowOverride"))
		End Get
		Set(value As Boolean)
			m__Row("AllowOverride") = value
		End Set
	End Property


	Public Overridable Property AllowZero As Boolean
		Get
			Return NothingIfNull(m__Row("AllowZero"))
		End Get
		Set(value As Boolean)
			m__Row("AllowZero") = value
		End Set
	End Property


	Public Overridable Property CommissionType As Object
		Get
			Return NothingIfNull(m__Row("CommissionType"))
		End Get
		Set(value As Object)
			m__Row("CommissionType") = NumericOrEmpty(value, TABLE_NAME, "CommissionType")
		End Set
	End Property


	Public Overridable Property CommPct As Object
		Get
			Return NothingIfNull(m__Row("CommPct"))
		End Get
		Set(value As Object)
			m__Row("CommPct") = NumericOrEmpty(value, TABLE_NAME, "CommPct")
		End Set
	End Property


	Public Overridable Property CommAmt As Object
		Get
			Return NothingIfNull(m__Row("CommAmt"))
		End Get
		Set(value As Object)
			m__Row("CommAmt") = NumericOrEmpty(value, TABLE_NAME, "CommAmt")
		End Set
	End Property


	Public Overridable Property Unit As String
		Get
			Return "" & m__Row("Unit")
		End Get
		Set(value As String)
			' Keeps at most 5 characters; SalesUnit, PurchaseUnit and PackageUnit below use the
			' same limit.
			m__Row("Unit") = Left(value, 5)
		End Set
	End Property


	Public Overridable Property Weight As Object
		Get
			Return NothingIfNull(m__Row("Weight"))
		End Get
		Set(value As Object)
			m__Row("Weight") = NumericOrEmpty(value, TABLE_NAME, "Weight")
		End Set
	End Property


	Public Overridable Property Length As Object
		Get
			Return NothingIfNull(m__Row("Length"))
		End Get
		Set(value As Object)
			m__Row("Length") = NumericOrEmpty(value, TABLE_NAME, "Length")
		End Set
	End Property


	Public Overridable Property VariableWeight As Boolean
		Get
			Return NothingIfNull(m__Row("VariableWeight"))
		End Get
		Set(value As Boolean)
			m__Row("VariableWeight") = value
		End Set
	End Property


	Public Overridable Property VariableLength As Boolean
		Get
			Return NothingIfNull(m__Row("VariableLength"))
		End Get
		Set(value As Boolean)
			m__Row("VariableLength") = value
		End Set
	End Property


	Public Overridable Property Specification As String
		Get
			Return "" & m__Row("Specification")
		End Get
		Set(value As String)
			' Keeps at most 80 characters.
			m__Row("Specification") = Left(value, 80)
		End Set
	End Property


	Public Overridable Property ProductPriceCategory As String
		Get
			Return "" & m__Row("ProductPriceCategory")
		End Get
		Set(value As String)
			' Keeps at most 25 characters, the same limit as Color and Size.
			m__Row("ProductPriceCategory") = Left(value, 25)
		End Set
	End Property


	Public Overridable Property PriceByCategory As Boolean
		Get
			Return NothingIfNull(m__Row("PriceByCategory"))
		End Get
		Set(value As Boolean)
			m__Row("PriceByCategory") = value
		End Set
	End Property


	Public Overridable Property GUIDProductClass As String
		Get
			Return "" & ToAdodbGuid(m__Row("GUIDProductClass"))
		End Get
		Set(value As String)
			m__Row("GUIDProductClass") = ToAdoDotNetGuid(value)
		End Set
	End Property


	Public Overridable Property LeadTime As Object
		Get
			Return NothingIfNull(m__Row("LeadTime"))
		End Get
		Set(value As Object)
			m__Row("LeadTime") = NumericOrEmpty(value, TABLE_NAME, "LeadTime")
		End Set
	End Property


	Public Overridable Property SalesCategory As String
		Get
			Return "" & m__Row("SalesCategory")
		End Get
		Set(value As String)
			' Keeps at most 8 characters, the same as ProductType.
			m__Row("SalesCategory") = Left(value, 8)
		End Set
	End Property


	Public Overridable Property Discontinued As Boolean
		Get
			Return NothingIfNull(m__Row("Discontinued"))
		End Get
		Set(value As Boolean)
			m__Row("Discontinued") = value
		End Set
	End Property


	Public Overridable Property CostMethod As String
		Get
			Return "" & m__Row("CostMethod")
		End Get
		Set(value As String)
			' Keeps only the first character, so a value such as "FIFO" is stored as "F";
			' InventoryControlType and AssemblyType are cut the same way.
			m__Row("CostMethod") = Left(value, 1)
		End Set
	End Property


	Public Overridable Property ProductType As String
		Get
			Return "" & m__Row("ProductType")
		End Get
		Set(value As String)
			m__Row("ProductType") = Left(value, 8)
		End Set
	End Property


	Public Overridable Property InventoryControlType As String
		Get
			Return "" & m__Row("InventoryControlType")
		End Get
		Set(value As String)
			m__Row("InventoryControlType") = Left(value, 1)
		End Set
	End Property


	Public Overridable Property AssemblyType As String
		Get
			Return "" & m__Row("AssemblyType")
		End Get
		Set(value As String)
			m__Row("AssemblyType") = Left(value, 1)
		End Set
	End Property


	Public Overridable Property CountCycle As String
		Get
			Return "" & m__Row("CountCycle")
		End Get
		Set(value As String)
			' Keeps at most 5 characters; GetOpenByCountCycleQuery applies no such cut to the
			' value it searches for.
			m__Row("CountCycle") = Left(value, 5)
		End Set
	End Property


	Public Overridable Property CreatedBy As String
		Get
			Return "" & m__Row("CreatedBy")
		End Get
		Set(value As String)
			' Keeps at most 3 characters, as does UpdatedBy.
			m__Row("CreatedBy") = Left(value, 3)
		End Set
	End Property


	Public Overridable Property CreatedDate As Object
		Get
			Return NothingIfNull(m__Row("CreatedDate"))
		End Get
		Set(value As Object)
			' Date columns store the result of DateOrEmpty, given the table and column name, and
			' are read through NothingIfNull as Object, like the numeric columns.
			m__Row("CreatedDate") = DateOrEmpty(value, TABLE_NAME, "CreatedDate")
		End Set
	End Property


	Public Overridable Property UpdatedBy As String
		Get
			Return "" & m__Row("UpdatedBy")
		End Get
		Set(value As String)
			m__Row("UpdatedBy") = Left(value, 3)
		End Set
	End Property


	Public Overridable Property UpdatedDate As Object
		Get
			Return NothingIfNull(m__Row("UpdatedDate"))
		End Get
		Set(value As Object)
			m__Row("UpdatedDate") = DateOrEmpty(value, TABLE_NAME, "UpdatedDate")
		End Set
	End Property


	Public Overridable Property Status As Boolean
		Get
			' NewTable gives this column a default of True, so a new row reads True here until
			' set.
			Return NothingIfNull(m__Row("Status"))
		End Get
		Set(value As Boolean)
			m__Row("Status") = value
		End Set
	End Property


	Public Overridable Property Note As String
		Get
			Return "" & m__Row("Note")
		End Get
		Set(value As String)
			' Note, PONote, TechSpec and WebAddress are stored with no length cut and are left out
			' of SmallColumns.
			m__Row("Note") = value
		End Set
	End Property


	Public Overridable Property Popup As Boolean
		Get
			Return NothingIfNull(m__Row("Popup"))
		End Get
		Set(value As Boolean)
			m__Row("Popup") = value
		End Set
	End Property


	Public Overridable Property PONote As String
		Get
			Return "" & m__Row("PONote")
		End Get
		Set(value As String)
			m__Row("PONote") = value
		End Set
	End Property


	Public Overridable Property POPopup As Boolean
		Get
			Return NothingIfNull(m__Row("POPopup"))
		End Get
		Set(value As Boolean)
			m__Row("POPopup") = value
		End Set
	End Property


	Public Overridable Property Color As String
		Get
			Return "" & m__Row("Color")
		End Get
		Set(value As String)
			' Keeps at most 25 characters.
			m__Row("Color") = Left(value, 25)
		End Set
	End Property


	Public Overridable Property Height As Object
		Get
			Return NothingIfNull(m__Row("Height"))
		End Get
		Set(value As Object)
			m__Row("Height") = NumericOrEmpty(value, TABLE_NAME, "Height")
		End Set
	End Property


	Public Overridable Property Size As String
		Get
			Return "" & m__Row("Size")
		End Get
		Set(value As String)
			m__Row("Size") = Left(value, 25)
		End Set
	End Property


	Public Overridable Property VariableHeight As Boolean
		Get
			Return NothingIfNull(m__Row("VariableHeight"))
		End Get
		Set(value As Boolean)
			m__Row("VariableHeight") = value
		End Set
	End Property


	Public Overridable Property VariableVolume As Boolean
		Get
			Return NothingIfNull(m__Row("VariableVolume"))
		End Get
		Set(value As Boolean)
			m__Row("VariableVolume") = value
		End Set
	End Property


	Public Overridable Property VariableWidth As Boolean
		Get
			Return NothingIfNull(m__Row("VariableWidth"))
		End Get
		Set(value As Boolean)
			m__Row("VariableWidth") = value
		End Set
	End Property


	Public Overridable Property Volume As Object
		Get
			Return NothingIfNull(m__Row("Volume"))
		End Get
		Set(value As Object)
			m__Row("Volume") = NumericOrEmpty(value, TABLE_NAME, "Volume")
		End Set
	End Property


	Public Overridable Property Width As Object
		Get
			Return NothingIfNull(m__Row("Width"))
		End Get
		Set(value As Object)
			m__Row("Width") = NumericOrEmpty(value, TABLE_NAME, "Width")
		End Set
	End Property


	Public Overridable Property TechSpec As String
		Get
			Return "" & m__Row("TechSpec")
		End Get
		Set(value As String)
			m__Row("TechSpec") = value
		End Set
	End Property


	Public Overridable Property WebAddress As String
		Get
			Return "" & m__Row("WebAddress")
		End Get
		Set(value As String)
			m__Row("WebAddress") = value
		End Set
	End Property


	Public Overridable Property AltDescription As String
		Get
			Return "" & m__Row("AltDescription")
		End Get
		Set(value As String)
			m__Row("AltDescription") = Left(value, 4095)
		End Set
	End Property


	Public Overridable Property Description As String
		Get
			Return "" & m__Row("Description")
		End Get
		Set(value As String)
			' Description and AltDescription both keep at most 4095 characters.
			m__Row("Description") = Left(value, 4095)
		End Set
	End Property


	Public Overridable Property GUIDProduct As String
		Get
			Return "" & ToAdodbGuid(m__Row("GUIDProduct"))
		End Get
		Set(value As String)
			' This is the key GenerateUpdateStatement builds its where clause from, so changing it
			' changes which database row the next generated command targets.
			m__Row("GUIDProduct") = ToAdoDotNetGuid(value)
		End Set
	End Property


	Public Overridable Property NotForResale As Boolean
		Get
			Return NothingIfNull(m__Row("NotForResale"))
		End Get
		Set(value As Boolean)
			m__Row("NotForResale") = value
		End Set
	End Property


	''' <summary>
	''' Typed Integer, unlike the other numeric columns, and stored with no helper; a Nothing result
	''' from NothingIfNull converts to 0, matching the NewTable default of 0.
	''' </summary>
	Public Overridable Property MaintainInventoryType As Integer
		Get
			Return NothingIfNull(m__Row("MaintainInventoryType"))
		End Get
		Set(value As Integer)
			m__Row("MaintainInventoryType") = value
		End Set
	End Property


	Public Overridable Property AvailOnWeb As Boolean
		Get
			Return NothingIfNull(m__Row("AvailOnWeb"))
		End Get
		Set(value As Boolean)
			m__Row("AvailOnWeb") = value
		End Set
	End Property


	Public Overridable Property ProductPicture As Byte()
		Get
			' The picture is read as a Byte array from the NothingIfNull result and written with
			' no size check.
			Return NothingIfNull(m__Row("ProductPicture"))
		End Get
		Set(value As Byte())
			m__Row("ProductPicture") = value
		End Set
	End Property


	Public Overridable Property ShipCompleteLots As Boolean
		Get
			Return NothingIfNull(m__Row("ShipCompleteLots"))
		End Get
		Set(value As Boolean)
			m__Row("ShipCompleteLots") = value
		End Set
	End Property


	Public Overridable Property AltWeight As Object
		Get
			Return NothingIfNull(m__Row("AltWeight"))
		End Get
		Set(value As Object)
			m__Row("AltWeight") = NumericOrEmpty(value, TABLE_NAME, "AltWeight")
		End Set
	End Property


	Public Overridable Property AltLength As Object
		Get
			Return NothingIfNull(m__Row("AltLength"))
		End Get
		Set(value As Object)
			m__Row("AltLength") = NumericOrEmpty(value, TABLE_NAME, "AltLength")
		End Set
	End Property


	Public Overridable Property AltHeight As Object
		Get
			Return NothingIfNull(m__Row("AltHeight"))
		End Get
		Set(value As Object)
			m__Row("AltHeight") = NumericOrEmpty(value, TABLE_NAME, "AltHeight")
		End Set
	End Property


	Public Overridable Property AltWidth As Object
		Get
			Return NothingIfNull(m__Row("AltWidth"))
		End Get
		Set(value As Object)
			m__Row("AltWidth") = NumericOrEmpty(value, TABLE_NAME, "AltWidth")
		End Set
	End Property


	Public Overridable Property AltVolume As Object
		Get
			Return NothingIfNull(m__Row("AltVolume"))
		End Get
		Set(value As Object)
			m__Row("AltVolume") = NumericOrEmpty(value, TABLE_NAME, "AltVolume")
		End Set
	End Property


	Public Overridable Property AltUnitsPerPalletLayer As Object
		Get
			Return NothingIfNull(m__Row("AltUnitsPerPalletLayer"))
		End Get
		Set(value As Object)
			' Stored through NumericOrEmpty into a Decimal column, like PalletLayers and the pack
			' quantities that follow.
			m__Row("AltUnitsPerPalletLayer") = NumericOrEmpty(value, TABLE_NAME, "AltUnitsPerPalletLayer")
		End Set
	End Property


	Public Overridable Property PalletLayers As Object
		Get
			Return NothingIfNull(m__Row("PalletLayers"))
		End Get
		Set(value As Object)
			m__Row("PalletLayers") = NumericOrEmpty(value, TABLE_NAME, "PalletLayers")
		End Set
	End Property


	Public Overridable Property InnerPackQty As Object
		Get
			Return NothingIfNull(m__Row("InnerPackQty"))
		End Get
		Set(value As Object)
			m__Row("InnerPackQty") = NumericOrEmpty(value, TABLE_NAME, "InnerPackQty")
		End Set
	End Property


	Public Overridable Property OuterPackQty As Object
		Get
			Return NothingIfNull(m__Row("OuterPackQty"))
		End Get
		Set(value As Object)
			m__Row("OuterPackQty") = NumericOrEmpty(value, TABLE_NAME, "OuterPackQty")
		End Set
	End Property


	Public Overridable Property Discountable As Boolean
		Get
			Return NothingIfNull(m__Row("Discountable"))
		End Get
		Set(value As Boolean)
			m__Row("Discountable") = value
		End Set
	End Property


	Public Overridable Property SalesUnit As String
		Get
			Return "" & m__Row("SalesUnit")
		End Get
		Set(value As String)
			m__Row("SalesUnit") = Left(value, 5)
		End Set
	End Property


	Public Overridable Property PurchaseUnit As String
		Get
			Return "" & m__Row("PurchaseUnit")
		End Get
		Set(value As String)
			m__Row("PurchaseUnit") = Left(value, 5)
		End Set
	End Property


	Public Overridable Property PackageUnit As String
		Get
			Return "" & m__Row("PackageUnit")
		End Get
		Set(value As String)
			m__Row("PackageUnit") = Left(value, 5)
		End Set
	End Property


	Public Overridable Property LandedCostFactor As Object
		Get
			Return NothingIfNull(m__Row("LandedCostFactor"))
		End Get
		Set(value As Object)
			' Stored through NumericOrEmpty into a Decimal column, like the other Object-typed
			' measures.
			m__Row("LandedCostFactor") = NumericOrEmpty(value, TABLE_NAME, "LandedCostFactor")
		End Set
	End Property


End Class
End Namespace
