Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' Shared helper contract whose row, table and dataset parameters are typed as Object, so
	''' callers bind late and each implementation must handle whatever object arrives.
	''' </summary>
	Public Interface ICommon
		''' <summary>
		''' ColumnIndex is Object, so it may carry a column name or a position; OriginalValue
		''' defaults to False when omitted.
		''' </summary>
		Function GetValue(ByVal DataRow As Object, ByVal ColumnIndex As Object, Optional ByVal OriginalValue As Boolean = False) As Object
		Function GetValues(ByVal DataRow As Object) As Object()
		Function ContainsColumn(ByVal DataTableOrRow As Object, ByVal ColumnName As String) As Boolean
		Sub SetValue(ByVal DataRow As Object, ByVal ColumnName As String, ByVal Value As Object)
		Function RecordsetFilterParser_ToOrsOfAnds(ByVal FilterExpression As String) As String
		Function GenerateFriendlyName(ColumnName As String) As String
		Function TransformFriendlyName(ColumnName As String) As String
		''' <summary>
		''' LookupPrice and LookupPrice2 share every parameter except the first, an ISession here
		''' and an IUser there; PriceDate, Quantity, Weight, Length and ExchangeRate are Object so
		''' they can hold Nothing.
		''' </summary>
		Function LookupPrice(Session As ISession, GUIDProduct As String, GUIDWarehouse As String, IDCust As String, ContractID As String, PriceDate As Object, PriceCode As String, PriceUnit As String, ProductPriceCategory As String, Quantity As Object, Weight As Object, Length As Object, DontUseListAsDefault As Boolean, ExchangeRate As Object) As IPriceInfo
		Function LookupPrice2(User As IUser, GUIDProduct As String, GUIDWarehouse As String, IDCust As String, ContractID As String, PriceDate As Object, PriceCode As String, PriceUnit As String, ProductPriceCategory As String, Quantity As Object, Weight As Object, Length As Object, DontUseListAsDefault As Boolean, ExchangeRate As Object) As IPriceInfo
		''' <summary>
		''' Hands its result back through the ByRef PriceList argument rather than a return value.
		''' </summary>
		Sub GetDisplayPriceList(User As IUser, GUIDProd As String, GUIDWarehouse As String, GUIDCust As String, ContID As String, IncludeAll As Boolean, PrCat As String, PrWeight As Object, PrLength As Object, PriceDate As Object, ExchangeRate As Object, ByRef PriceList As IPriceList)
		Function ElapsedTimeFormat(ByVal Value As Object) As String
		''' <summary>
		''' Takes four number and type pairs and writes Phone, FAX and EMail back ByRef; Formatted
		''' defaults to True.
		''' </summary>
		Sub GetPhoneFaxEmail(ByVal Phone1 As String, ByVal Phone1Type As Integer, ByVal Phone2 As String, ByVal Phone2Type As Integer, ByVal Phone3 As String, ByVal Phone3Type As Integer, ByVal Phone4 As String, ByVal Phone4Type As Integer, ByRef Phone As String, ByRef FAX As String, ByRef EMail As String, Optional ByVal Formatted As Boolean = True)
		Function FormatVELVATRAPhone(p As String) As String
		''' <summary>
		''' Each TryParse method returns Boolean and passes the parsed parts out through ByRef Short
		''' arguments that default to 0S, so a caller can omit them and test only the result.
		''' </summary>
		Function WeekTryParse(Timestamp As Date, Value As String, Optional ByRef Year As Short = 0S, Optional ByRef Week As Short = 0S) As Boolean
		Function MonthTryParse(Timestamp As Date, Value As String, Optional ByRef Year As Short = 0S, Optional ByRef Month As Short = 0S) As Boolean
		Function QuarterTryParse(Timestamp As Date, Value As String, Optional ByRef Year As Short = 0S, Optional ByRef Quarter As Short = 0S) As Boolean
		Function YearTryParse(Timestamp As Date, Value As String, Optional ByRef Year As Short = 0S) As Boolean
		''' <summary>
		''' IsoWeek and IsoWeekYear are separate members because under ISO 8601 a date near the turn
		''' of the year can fall in a week numbered from the adjacent year.
		''' </summary>
		Function IsoWeek(Value As Date) As Integer
		Function IsoWeekYear(Value As Date) As Integer
		Function IsoWeeksInYear(Year As Integer) As Integer
		Function IsoWeekStart(Year As Integer, Week As Integer) As Date
		Function IsoWeekValueList(Year As Integer, Week As Integer) As String
		''' <summary>
		''' Returns SQL text; StartRow and RowCount are Integers for paging, and IncludeCount is a
		''' separate Boolean switch.
		''' </summary>
		Function Lookup_GetDataSql(ByVal Query As String, ByVal Columns As String, ByVal Filter As String, ByVal Sort As String, ByVal StartRow As Integer, ByVal RowCount As Integer, ByVal IncludeCount As Boolean) As String
		Function Lookup_GetSummarySql(ByVal Query As String, ByVal Filter As String, ByVal Expressions As String) As String
		Function Lookup_GetCountSql(ByVal Query As String, ByVal Filter As String) As String
		''' <summary>
		''' Returns the filter clause and writes SortOrder back ByRef, beside the PreSortOrder and
		''' PostSortOrder inputs.
		''' </summary>
		Function Lookup_FilterClauseSql(Columns As String, SelText As String, IsDate As Boolean, PrependAnd As Boolean, PreSortOrder As String, PostSortOrder As String, ByRef SortOrder As String, BeginsWith As Boolean) As String
		Function FormatApproximateAmount(Amount As Object, IsCurrency As Boolean) As String
		Function PrettyPrintXML(ByVal Xml As String) As String
		''' <summary>
		''' Namespaces and Locations are two-dimensional arrays passed ByRef, and Message is a ByRef
		''' text output beside the Boolean result.
		''' </summary>
		Function XPathSearch(ByRef Namespaces As String(,), ByVal Xml As String, ByVal XPath As String, ByRef Locations As Integer(,), ByRef Message As String) As Boolean
		Sub SetProperty(Obj As Object, PropertyName As String, Value As Object)
		Function GetProperty(Obj As Object, PropertyName As String) As Object
		Function EvaluateExpression(ExpressionString As String, ByRef Message As String) As Object
		''' <summary>
		''' GetExceptionInfo accepts any Object, while GetLastMethodCall requires an Exception.
		''' </summary>
		Function GetExceptionInfo(Ex As Object) As IException
		Function GetLastMethodCall(Ex As Exception) As String
		ReadOnly Property Edition As String
		Function GetColumnCount(ByVal DataTable As Object) As Integer
		Function GetColumnName(ByVal DataTable As Object, ByVal Index As Object) As String
		''' <summary>
		''' Column types are reported as ADODB.DataTypeEnum; Index is Object here, but GetDataRow
		''' takes an Integer.
		''' </summary>
		Function GetColumnType(ByVal DataTable As Object, ByVal Index As Object) As ADODB.DataTypeEnum
		Function GetDataTable(ByVal DataSet As Object, ByVal TableName As String) As Object
		Function GetRowCount(ByVal DataTable As Object) As Integer
		Function GetDataRow(ByVal DataTable As Object, ByVal I As Integer) As Object
	End Interface
End Namespace
