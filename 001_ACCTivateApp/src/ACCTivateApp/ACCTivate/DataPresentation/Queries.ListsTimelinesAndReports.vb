Imports System.Data.SqlClient
Imports System.Threading
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataPresentation

''' <summary>
''' Reworks a list's rows after they are read and before they become ListItems.
''' </summary>
Public Delegate Sub ListPostProcessor(Table As DataTable)

Partial Public Class Queries

#Region "Lists"
    ''' <summary>
    ''' Reads one page of a list. ListData names the key and the four panel columns (ItemKey,
    ''' UpperLeft, UpperRight, LowerLeft, LowerRight). Rows are limited by AdditionalFilter and the
    ''' ad-hoc filter in SQL; search terms are matched against FilterTextColumns here, and the best
    ''' matches come first. Without search terms the list is in DefaultSortOrder.
    ''' </summary>
    Public Async Function GetListAsync(Start As Integer, Count As Integer, SortAscending As Boolean, SearchTerms As String, FilterExpression As IAdhocFilter, FilterTextColumns As String, DefaultSortOrder As String, ListData As String(), AdditionalColumns As String, AdditionalOuterColumns As String, AdditionalFilter As String, AdditionalParameters As List(Of IDbDataParameter), TableExpression As String, LocalFiltering As Boolean, InVELVATRA As Boolean, PostProcessor As ListPostProcessor, CancellationToken As CancellationToken) As Task(Of List(Of ListItem))
        ' ListData must hold at least five entries; String.Format takes the array as its
        ' arguments, so entries 0 to 4 fill ItemKey to LowerRight in order, and fewer than five
        ' raises a FormatException.
        Dim Panel As String = String.Format("{0} AS ItemKey,{1} AS UpperLeft,{2} AS UpperRight,{3} AS LowerLeft,{4} AS LowerRight", ListData)
        ' Columns, table expression, filter and sort order are joined into the SQL text as given,
        ' so each must be an SQL fragment; only AdditionalParameters are bound. There is no TOP or
        ' OFFSET, so every row that passes the WHERE clause is read.
        Dim SQL As String = "SELECT " & Panel & If(String.IsNullOrEmpty(AdditionalColumns), "", "," & AdditionalColumns) &
            If(String.IsNullOrEmpty(AdditionalOuterColumns), "", "," & AdditionalOuterColumns) &
            " FROM " & TableExpression & WhereClause(FilterExpression, AdditionalFilter) &
            " ORDER BY " & DefaultSortOrder & If(SortAscending, " ASC", " DESC")
        ' The whole filtered result is loaded because search scores are computed in .NET, so Start
        ' and Count can only be applied after ranking at the end.
        Dim Table As DataTable = Await ReadTableAsync(SQL, AdditionalParameters, CancellationToken).ConfigureAwait(False)
        ' The post-processor runs before any ListItem is built, so changes it makes to the table's
        ' values are what the items and search scoring see.
        If PostProcessor IsNot Nothing Then PostProcessor(Table)

        ' A blank or whitespace-only search gives Nothing here, which turns off both the score
        ' filter and the re-sort below and leaves the SQL order.
        Dim Terms As SearchTerms = If(String.IsNullOrWhiteSpace(SearchTerms), Nothing, New SearchTerms(SearchTerms))
        ' FilterTextColumns is comma-separated; for example "InvoiceNumber, PO,," gives the two
        ' names InvoiceNumber and PO, with blanks trimmed and empty entries dropped.
        Dim Columns As List(Of String) = FilterTextColumns.Split(","c).Select(Function(c) c.Trim).Where(Function(c) c <> "").ToList
        Dim Items As New List(Of ListItem)
        For Each row As DataRow In Table.Rows
            Dim Values As List(Of KeyValuePair(Of String, String)) = GetColValues(Columns, row)
            ' The five aliases written into the SELECT above are read back here by name, so
            ' renaming an alias there breaks this line.
            Dim Item As New ListItem With {.ItemKey = row("ItemKey"), .UpperLeft = row("UpperLeft"), .UpperRight = row("UpperRight"),
                .LowerLeft = row("LowerLeft"), .LowerRight = row("LowerRight"), .FilterColumnValues = Values}
            If Terms IsNot Nothing Then
                ' Each filter column value is scored as its own SearchText, and the row's ranking
                ' is the combined score for all of them.
                Item.Ranking = Terms.MatchScore(Values.Select(Function(v) New SearchText(v.Value)).ToList)
                ' Rows scoring zero or less are skipped, so a search both filters and ranks the
                ' list.
                If Item.Ranking <= 0 Then Continue For
                ' Match details are built only for rows that are kept.
                Item.Matches = GetMatches(Terms, Values)
            End If
            Items.Add(Item)
        Next
        ' OrderByDescending is a stable sort, so rows with equal ranking stay in the
        ' DefaultSortOrder order the query returned.
        If Terms IsNot Nothing Then Items = Items.OrderByDescending(Function(i) i.Ranking).ToList
        ' Start is zero-based: Start=20 and Count=10 return items 21 to 30 of the ranked list, and
        ' a Start past the end returns an empty list.
        Return Items.Skip(Start).Take(Count).ToList
    End Function

    ''' <summary>
    ''' The number of rows GetListAsync gives for the same search and filters.
    ''' </summary>
    Public Async Function GetTableCountAsync(SearchTerms As String, FilterExpression As IAdhocFilter, FilterTextColumns As String, AdditionalColumns As String, AdditionalFilter As String, AdditionalParameters As List(Of IDbDataParameter), TableExpression As String, InVELVATRA As Boolean, CancellationToken As CancellationToken) As Task(Of Object)
        ' Without search terms no row is dropped in memory, so SQL can count directly using the
        ' same WhereClause the list query uses.
        If String.IsNullOrWhiteSpace(SearchTerms) Then
            Dim Table As DataTable = Await ReadTableAsync("SELECT COUNT(*) FROM " & TableExpression & WhereClause(FilterExpression, AdditionalFilter), AdditionalParameters, CancellationToken).ConfigureAwait(False)
            ' COUNT(*) always returns one row with one column, and that value is returned boxed.
            Return Table.Rows(0)(0)
        End If
        ' With search terms, matching happens only in memory, so the count runs the full list
        ' query: all rows, every panel column NULL, and sort "1" since order does not matter when
        ' only the number of kept items is used. No post-processor is passed here.
        Dim Items As List(Of ListItem) = Await GetListAsync(0, Integer.MaxValue, True, SearchTerms, FilterExpression, FilterTextColumns, "1", {"NULL", "NULL", "NULL", "NULL", "NULL"}, AdditionalColumns, "", AdditionalFilter, AdditionalParameters, TableExpression, False, InVELVATRA, Nothing, CancellationToken).ConfigureAwait(False)
        Return Items.Count
    End Function

    ''' <summary>
    ''' The columns a list may be filtered on, with their types, as an empty table.
    ''' </summary>
    Public Function GetTableFilterColumnsAsync(TableExpression As String, ColumnList As String, InVELVATRA As Boolean, CancellationToken As CancellationToken) As Task(Of DataTable)
        ' WHERE 1=0 returns no rows, but the reader still carries the result schema, so Load
        ' creates every listed column with its .NET type.
        Return ReadTableAsync("SELECT " & ColumnList & " FROM " & TableExpression & " WHERE 1=0", Nothing, CancellationToken)
    End Function

    ''' <summary>
    ''' Callers append the result straight after the table expression, so it either is empty or
    ''' starts with a space.
    ''' </summary>
    Private Shared Function WhereClause(FilterExpression As IAdhocFilter, AdditionalFilter As String) As String
        Dim Conditions As New List(Of String)
        ' Each condition is wrapped in parentheses so an OR inside one cannot bind to the other;
        ' for example "FromQB=0" plus a filter "A=1 Or B=2" gives " WHERE (FromQB=0) AND (A=1 Or
        ' B=2)".
        If Not String.IsNullOrEmpty(AdditionalFilter) Then Conditions.Add("(" & AdditionalFilter & ")")
        If FilterExpression?.AsExpression IsNot Nothing Then
            ' The DevExpress helper turns the ad-hoc filter's criteria into an MS SQL condition
            ' string; a filter whose AsExpression is Nothing adds no condition.
            Conditions.Add("(" & DevExpress.Data.Filtering.CriteriaToWhereClauseHelper.GetMsSqlWhere(FilterExpression.AsExpression) & ")")
        End If
        Return If(Conditions.Count = 0, "", " WHERE " & String.Join(" AND ", Conditions))
    End Function

    Private Async Function ReadTableAsync(SQL As String, Parameters As List(Of IDbDataParameter), CancellationToken As CancellationToken) As Task(Of DataTable)
        ' Each call opens its own connection and disposes it and the command when done, so no
        ' connection stays open between calls.
        Using cn As SqlConnection = m_User.OpenDBConnectionADODotNet(), cmd As New SqlCommand(SQL, cn)
            If Parameters IsNot Nothing Then
                For Each p As IDbDataParameter In Parameters
                    ' Parameters are copied by name and value into new SqlParameter objects; the
                    ' caller's objects are never added to this command's collection, so one list
                    ' can be passed to several calls.
                    cmd.Parameters.Add(New SqlParameter(p.ParameterName, p.Value))
                Next
            End If
            Using dr As SqlDataReader = Await cmd.ExecuteReaderAsync(CancellationToken).ConfigureAwait(False)
                Dim Table As New DataTable
                ' Load reads every row into memory before the reader and connection are closed by
                ' the Using blocks.
                Table.Load(dr)
                Return Table
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A column's value as text; a missing column or NULL gives "".
    ''' </summary>
    Private Shared Function GetRowValue(row As DataRow, ColumnName As String) As String
        ' Checking the column first lets callers ask for a column a query did not select without
        ' an exception.
        If Not row.Table.Columns.Contains(ColumnName) OrElse row.IsNull(ColumnName) Then Return ""
        ' Convert.ToString formats dates and numbers with the current culture.
        Return Convert.ToString(row(ColumnName))
    End Function
#End Region

#Region "Custom fields"
    ''' <summary>
    ''' The custom fields defined for TableID with this record's values: Sequence, Label, Value and
    ''' FieldType, one row a field, in a table named "CustomFields".
    ''' </summary>
    Private Shared Async Function GetCustomFields(cn As SqlConnection, TableID As String, KeyColumn As String, Key As Guid) As Task(Of DataTable)
        Dim Definitions As DataTable = Await GetCustomFieldDefinitions(cn, TableID).ConfigureAwait(False)
        Dim Result As New DataTable("CustomFields")
        Result.Columns.Add("Sequence", GetType(Integer))
        Result.Columns.Add("Label", GetType(String))
        Result.Columns.Add("Value", GetType(Object))
        Result.Columns.Add("FieldType", GetType(String))
        For Each def As DataRow In Definitions.Rows
            ' One query runs per field definition: the field, table and key column names come from
            ' the definition rows and arguments and are written into the text in brackets, and
            ' only the key value is bound.
            Using cmd As New SqlCommand(String.Format("SELECT [{0}] FROM [{1}] WHERE [{2}]=@Key", def.Field(Of String)("FieldName"), def.Field(Of String)("TableName"), KeyColumn), cn)
                cmd.Parameters.AddWithValue("@Key", Key)
                ' ExecuteScalarAsync gives Nothing when no row has this key, and that is stored as
                ' DBNull, the same as a NULL column value; this call takes no cancellation token.
                Result.Rows.Add(def("Sequence"), def("Label"), If(Await cmd.ExecuteScalarAsync().ConfigureAwait(False), DBNull.Value), def("FieldType"))
            End Using
        Next
        Return Result
    End Function
#End Region

#Region "Timelines"
    ''' <summary>
    ''' One page of a timeline, newest first: rows Start+1 to Start+Count of UnionSQL.
    ''' </summary>
    Private Async Function GetTimelineAsync(TimelineInfo As List(Of UnionTypeDefinition), ParameterName As String, ID As Guid, TypeFilter As List(Of String), LookFor As String, Start As Integer, Count As Integer) As Task(Of DataView)
        ' UnionSQL numbers rows newest first as rn, so a page is a range on rn: Start=20 and
        ' Count=10 keep rn 21 to 30. The range is applied in an outer query because ROW_NUMBER
        ' cannot be filtered in the WHERE of the same SELECT.
        Dim SQL As String = "SELECT * FROM (" & UnionSQL(TimelineInfo, TypeFilter, LookFor) & ") AS u WHERE rn>@Start AND rn<=@End ORDER BY rn"
        ' Start+Count is computed as Integer, so a total above Integer.MaxValue raises an
        ' OverflowException. The call uses CancellationToken.None, so a timeline read cannot be
        ' cancelled.
        Dim Table As DataTable = Await ReadTableAsync(SQL, TimelineParameters(ParameterName, ID, LookFor, New SqlParameter("@Start", Start), New SqlParameter("@End", Start + Count)), CancellationToken.None).ConfigureAwait(False)
        ' The view keeps the table's row order, which the ORDER BY rn above already sets.
        Return Table.DefaultView
    End Function

    Private Async Function GetTimelineCountAsync(TimelineInfo As List(Of UnionTypeDefinition), ParameterName As String, ID As Guid, TypeFilter As List(Of String), LookFor As String) As Task(Of Object)
        ' The count query gets the same key, search and salesperson parameters as the page query,
        ' but no @Start or @End.
        Dim Table As DataTable = Await ReadTableAsync(UnionCountSQL(TimelineInfo, TypeFilter, LookFor), TimelineParameters(ParameterName, ID, LookFor), CancellationToken.None).ConfigureAwait(False)
        Return Table.Rows(0)(0)
    End Function

    ''' <summary>
    ''' The record's key, @LookFor when searching, and @SalespersonPK for a user restricted by
    ''' salesperson (the customer timeline's qualifier reads it).
    ''' </summary>
    Private Function TimelineParameters(ParameterName As String, ID As Guid, LookFor As String, ParamArray More As IDbDataParameter()) As List(Of IDbDataParameter)
        ' ParameterName must be the name written into the timeline's table definitions, for
        ' example "@GUIDOrder" for the order timeline.
        Dim List As New List(Of IDbDataParameter) From {New SqlParameter(ParameterName, ID)}
        ' Only Nothing leaves out @LookFor; an empty string still adds it, although UnionSQL then
        ' writes no search condition that reads it.
        If LookFor IsNot Nothing Then List.Add(New SqlParameter("@LookFor", LookFor))
        ' This is added for every timeline of a restricted user, whether or not that timeline's
        ' SQL reads it.
        If m_User.RestrictBySalesperson Then List.Add(New SqlParameter("@SalespersonPK", m_User.SalespersonPK))
        ' More carries the paging parameters from GetTimelineAsync; count calls pass none.
        List.AddRange(More)
        Return List
    End Function

    Public Function GetCustomerTimelineAsync(GUIDCustomer As Guid, TypeFilter As List(Of String), LookFor As String, Start As Integer, Count As Integer) As Task(Of DataView)
        ' Customer and vendor timelines use the names "@IDCustomer" and "@IDVendor", so their
        ' definitions must use those names rather than GUID-prefixed ones.
        Return GetTimelineAsync(_CustomerTimelineInfo, "@IDCustomer", GUIDCustomer, TypeFilter, LookFor, Start, Count)
    End Function

    Public Function GetCustomerTimelineCountAsync(GUIDCustomer As Guid, TypeFilter As List(Of String), LookFor As String) As Task(Of Object)
        Return GetTimelineCountAsync(_CustomerTimelineInfo, "@IDCustomer", GUIDCustomer, TypeFilter, LookFor)
    End Function

    Public Function GetInvoiceTimelineAsync(GUIDInvoice As Guid, TypeFilter As List(Of String), LookFor As String, Start As Integer, Count As Integer) As Task(Of DataView)
        ' "@GUIDInvoice" is the name written into every definition from GetInvoiceTimelineInfo.
        Return GetTimelineAsync(_InvoiceTimelineInfo, "@GUIDInvoice", GUIDInvoice, TypeFilter, LookFor, Start, Count)
    End Function

    Public Function GetOrderTimelineAsync(GUIDOrder As Guid, TypeFilter As List(Of String), LookFor As String, Start As Integer, Count As Integer) As Task(Of DataView)
        ' "@GUIDOrder" is the name the order definitions and the issue definition added by
        ' AddActivityTimelineInfo both read.
        Return GetTimelineAsync(_OrderTimelineInfo, "@GUIDOrder", GUIDOrder, TypeFilter, LookFor, Start, Count)
    End Function

    Public Function GetOrderTimelineCountAsync(GUIDOrder As Guid, TypeFilter As List(Of String), LookFor As String) As Task(Of Object)
        Return GetTimelineCountAsync(_OrderTimelineInfo, "@GUIDOrder", GUIDOrder, TypeFilter, LookFor)
    End Function

    Public Function GetPOTimelineAsync(GUIDPO As Guid, TypeFilter As List(Of String), LookFor As String, Start As Integer, Count As Integer) As Task(Of DataView)
        ' "@GUIDPO" is read by both the purchase invoice and the receipt definitions of
        ' GetPOTimelineInfo.
        Return GetTimelineAsync(_POTimelineInfo, "@GUIDPO", GUIDPO, TypeFilter, LookFor, Start, Count)
    End Function

    Public Function GetPOTimelineCountAsync(GUIDPO As Guid, TypeFilter As List(Of String), LookFor As String) As Task(Of Object)
        Return GetTimelineCountAsync(_POTimelineInfo, "@GUIDPO", GUIDPO, TypeFilter, LookFor)
    End Function

    Public Function GetProductTimelineAsync(GUIDProduct As Guid, TypeFilter As List(Of String), LookFor As String, Start As Integer, Count As Integer) As Task(Of DataView)
        Return GetTimelineAsync(_ProductTimelineInfo, "@GUIDProduct", GUIDProduct, TypeFilter, LookFor, Start, Count)
    End Function

    Public Function GetProductTimelineCountAsync(GUIDProduct As Guid, TypeFilter As List(Of String), LookFor As String) As Task(Of Object)
        Return GetTimelineCountAsync(_ProductTimelineInfo, "@GUIDProduct", GUIDProduct, TypeFilter, LookFor)
    End Function

    Public Function GetVendorTimelineAsync(GUIDVendor As Guid, TypeFilter As List(Of String), LookFor As String, Start As Integer, Count As Integer) As Task(Of DataView)
        Return GetTimelineAsync(_VendorTimelineInfo, "@IDVendor", GUIDVendor, TypeFilter, LookFor, Start, Count)
    End Function

    Public Function GetVendorTimelineCountAsync(GUIDVendor As Guid, TypeFilter As List(Of String), LookFor As String) As Task(Of Object)
        Return GetTimelineCountAsync(_VendorTimelineInfo, "@IDVendor", GUIDVendor, TypeFilter, LookFor)
    End Function

    Public Function GetActivityTimelineAsync(GUIDIssue As Guid, TypeFilter As List(Of String), LookFor As String, Start As Integer, Count As Integer) As Task(Of DataView)
        Return GetTimelineAsync(_ActivityTimelineInfo, "@GUIDIssue", GUIDIssue, TypeFilter, LookFor, Start, Count)
    End Function

    Public Function GetActivityTimelineCountAsync(GUIDIssue As Guid, TypeFilter As List(Of String), LookFor As String) As Task(Of Object)
        Return GetTimelineCountAsync(_ActivityTimelineInfo, "@GUIDIssue", GUIDIssue, TypeFilter, LookFor)
    End Function
#End Region

#Region "Filters and reports"
    ''' <summary>
    ''' The saved filters of one list that this user may use: the user's own and those shared with
    ''' all users (NULL GUIDAccess), by description.
    ''' </summary>
    Public Async Function GetFilters(ItemType As DataPresentationTypes, GUIDAccess As String, CancellationToken As CancellationToken) As Task(Of List(Of FilterDefinition))
        ' FilterType is bound as the enum member's name. An empty or Nothing GUIDAccess binds
        ' NULL, and GUIDAccess=NULL is never true, so only filters shared with all users come
        ' back; text that is not a GUID makes New Guid throw a FormatException.
        Dim Table As DataTable = Await ReadTableAsync("SELECT GUIDPresentationFilter,Description,Definition,System FROM tbPresentationFilter WHERE FilterType=@FilterType AND (GUIDAccess IS NULL OR GUIDAccess=@GUIDAccess) ORDER BY Description",
            New List(Of IDbDataParameter) From {New SqlParameter("@FilterType", ItemType.ToString), New SqlParameter("@GUIDAccess", If(String.IsNullOrEmpty(GUIDAccess), DBNull.Value, CObj(New Guid(GUIDAccess))))}, CancellationToken).ConfigureAwait(False)
        Return (From row In Table.Rows.Cast(Of DataRow)()
                Select New FilterDefinition(row.Field(Of Guid)("GUIDPresentationFilter"), row.Field(Of String)("Description"), row.Field(Of String)("Definition"),
                                            If(CBool(If(row("System"), False)), FilterAttributes.IsSystem, CType(0, FilterAttributes)))).ToList
    End Function

    ''' <summary>
    ''' The reports (ReportID, Description) of a document type, by description, with
    ''' DefaultReportID first when it is among them.
    ''' </summary>
    Public Function GetReportListAsync(DocumentType As String, DefaultReportID As String) As Task(Of List(Of Tuple(Of String, String)))
        Return GetReportListAsync({DocumentType}, DefaultReportID)
    End Function

    Public Async Function GetReportListAsync(DocumentTypes As String(), DefaultReportID As String) As Task(Of List(Of Tuple(Of String, String)))
        Dim Parameters As New List(Of IDbDataParameter)
        ' One parameter per document type, so two types give "IN (@DocumentType0,@DocumentType1)"
        ' with each value bound rather than written into the SQL.
        For i As Integer = 0 To DocumentTypes.Length - 1
            Parameters.Add(New SqlParameter("@DocumentType" & i, DocumentTypes(i)))
        Next
        Dim Table As DataTable = Await ReadTableAsync("SELECT ReportID,Description FROM tbReportDefinition WHERE DocumentType IN (" & String.Join(",", Parameters.Select(Function(p) p.ParameterName)) & ") ORDER BY Description", Parameters, CancellationToken.None).ConfigureAwait(False)
        ' Ordering a Boolean descending puts True first, and LINQ's Order By is stable, so the
        ' default report moves to the top while the rest keep the SQL description order; the ID
        ' match ignores case.
        Return (From row In Table.Rows.Cast(Of DataRow)()
                Order By String.Equals(row.Field(Of String)("ReportID"), DefaultReportID, StringComparison.OrdinalIgnoreCase) Descending
                Select Tuple.Create(row.Field(Of String)("ReportID"), row.Field(Of String)("Description"))).ToList
    End Function

    Public Function GetReportInfoAsync(DocumentType As String) As Task(Of List(Of Tuple(Of String, String)))
        Return GetReportListAsync({DocumentType}, "")
    End Function
#End Region

End Class

''' <summary>
''' Values the queries write into their SQL.
''' </summary>
Public Module GlobalTypes
    ''' <summary>
    ''' The permission level at which a timeline type is left out.
    ''' </summary>
    Public Const DataAccess As Common.AccessPermissionType = Common.AccessPermissionType.NoPermission

    ''' <summary>
    ''' tbNotes.NoteType codes of the notes a customer's timeline shows.
    ''' </summary>
    Public NotInheritable Class NoteType
        Public Const Account As String = "A"
        Public Const Customer As String = "C"
        Public Const Lead As String = "L"
    End Class
End Module
End Namespace
