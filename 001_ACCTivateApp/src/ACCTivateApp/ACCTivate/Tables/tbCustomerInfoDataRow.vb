' Wraps one row of the tbCustomerInfo table in typed properties and builds the SQL that reads or
' updates it. A row comes from a locally built schema, from an empty server query, from a lookup
' by GUIDCustomer, or from a caller's own table. The properties read and write the wrapped m__Row
' directly: text is cut to fixed lengths, GUIDs go through the Common conversion pair, and dates
' and numbers go through TableRow helpers. Update commands come from SQLModifyGenerator, and their
' WHERE clause is built from the row's current GUIDCustomer value.
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.Tables

Public Class tbCustomerInfoDataRow : Inherits TableRow

  ''' <summary>
  ''' Lists every column of NewTable except WebAddress and InvoiceText, in the bracketed
  ''' comma-separated form that the Columns argument of the Open…ByGUIDCustomer methods places after
  ''' "Select".
  ''' </summary>
  Public Const SmallColumns As String = "[GUIDCustomer], [DateOpened], [LastCreditReview], [OwnershipStyle], [AnnualSales], [CreditRating], [CreditRatingSource], [ClosingAgeHistory], [PriceCode], [TradeDiscountPct], [Login], [Password], [DefaultReference], [DefaultReference2], [AlternateCustomerID], [GUIDBranch], [MarketingCode], [GUIDPartner], [GUIDReferredBy], [ReferredByType], [GUIDTemplate], [WebCustomerID], [IgnoreOverdueInvoices]"

  Const TABLE_NAME As String = "tbCustomerInfo"

  ''' <summary>
  ''' Builds the schema in memory with no database round trip. The column types match what the
  ''' properties store: Guid for the GUID properties, DateTime, Decimal, String and Boolean. Only
  ''' the two columns given a default start non-null, and every other column of a new row starts as
  ''' DBNull.
  ''' </summary>
  Public Shared Function NewTable() As DataTable
    Dim res As New DataTable( TABLE_NAME )

    res.Columns.Add("GUIDCustomer", GetType(System.Guid) )
    ' A new row therefore holds Guid.Empty rather than DBNull as its key, and
    ' GenerateUpdateStatement builds its WHERE clause from that value until the key is set.
    res.Columns( "GUIDCustomer" ).DefaultValue = System.Guid.Empty
    res.Columns.Add("WebAddress", GetType(String) )
    res.Columns.Add("DateOpened", GetType(DateTime) )
    res.Columns.Add("LastCreditReview", GetType(DateTime) )
    res.Columns.Add("OwnershipStyle", GetType(String) )
    res.Columns.Add("AnnualSales", GetType(Decimal) )
    res.Columns.Add("CreditRating", GetType(String) )
    res.Columns.Add("CreditRatingSource", GetType(String) )
    res.Columns.Add("ClosingAgeHistory", GetType(String) )
    res.Columns.Add("PriceCode", GetType(String) )
    res.Columns.Add("TradeDiscountPct", GetType(Decimal) )
    res.Columns.Add("InvoiceText", GetType(String) )
    res.Columns.Add("Login", GetType(String) )
    res.Columns.Add("Password", GetType(String) )
    res.Columns.Add("DefaultReference", GetType(String) )
    res.Columns.Add("DefaultReference2", GetType(String) )
    res.Columns.Add("AlternateCustomerID", GetType(String) )
    res.Columns.Add("GUIDBranch", GetType(System.Guid) )
    res.Columns.Add("MarketingCode", GetType(String) )
    res.Columns.Add("GUIDPartner", GetType(System.Guid) )
    res.Columns.Add("GUIDReferredBy", GetType(System.Guid) )
    res.Columns.Add("ReferredByType", GetType(String) )
    res.Columns.Add("GUIDTemplate", GetType(System.Guid) )
    res.Columns.Add("WebCustomerID", GetType(String) )
    res.Columns.Add("IgnoreOverdueInvoices", GetType(Boolean) )
    ' A freshly created row holds False here instead of DBNull, so the Boolean getter has a real
    ' value to return.
    res.Columns( "IgnoreOverdueInvoices" ).DefaultValue = False

    Return res
  End Function

  ''' <summary>
  ''' The condition 1 = 0 matches no row, so only the server's column layout comes back, giving an
  ''' empty table whose types follow the database rather than the hand-built schema above.
  ''' </summary>
  Public Shared Function NewTable(Session As Session) As DataTable
    Return Session.Connections.ReturnDataTable("SELECT * FROM [tbCustomerInfo] WHERE 1 = 0", TABLE_NAME, False)
  End Function

  ''' <summary>
  ''' Each instance made this way owns a private one-row table, so its row is never shared with
  ''' another wrapper.
  ''' </summary>
  Public Sub New()
    MyBase.New

    Dim dt As DataTable = NewTable()
    m__Row = dt.NewRow()
    dt.Rows.Add(m__Row)
  End Sub

  ''' <summary>
  ''' The new row is added to the caller's table at once, so GenerateUpdateStatementsForTable and
  ''' CollectionFromTable on that table include it.
  ''' </summary>
  Public Sub New( ByVal Table As DataTable )
    MyBase.New

    m__Row = Table.NewRow()
    Table.Rows.Add( m__Row )
  End Sub

  ''' <summary>
  ''' Wraps the given row itself, so property setters change that row inside whatever table holds
  ''' it.
  ''' </summary>
  Public Sub New( ByVal Row As DataRow )
    MyBase.New

    m__Row = Row
  End Sub

  ''' <summary>
  ''' The key value is read from the row through GetDataRowValue and passed to SQLIsEqualTo, which
  ''' supplies the comparison text after "[GUIDCustomer]". AcceptChanges is passed on unchanged. The
  ''' result may be Nothing, which GenerateUpdateStatementsForTable checks for.
  ''' </summary>
  Public Overrides Function GenerateUpdateStatement( Optional ByVal AcceptChanges As Boolean = False ) As System.Data.SqlClient.SqlCommand
    Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[GUIDCustomer]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDCustomer")), AcceptChanges )
  End Function

  ''' <summary>
  ''' Same as the instance method but works on any DataRow; the parameter named m__Row hides the
  ''' field, so only the argument is used.
  ''' </summary>
  Public Shared Function GenerateUpdateStatementForRow( ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False ) As System.Data.SqlClient.SqlCommand
    Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[GUIDCustomer]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDCustomer")), AcceptChanges )
  End Function

  ''' <summary>
  ''' Walks the rows in table order and appends each command that is not Nothing, so rows that yield
  ''' no command add nothing and an empty table leaves Statements unchanged.
  ''' </summary>
  Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, Statements As System.Collections.ArrayList, Optional ByVal AcceptChanges As Boolean = False )
    For Each r As DataRow In Table.Rows
      Dim sc As SqlClient.SqlCommand = tbCustomerInfoDataRow.GenerateUpdateStatementForRow(r, AcceptChanges)
	  if not sc is nothing then
        Statements.Add( sc )
      end if
    Next
  End Sub

  ''' <summary>
  ''' Each wrapper shares its DataRow with the table, so edits through the collection change the
  ''' table; an empty table gives an empty collection.
  ''' </summary>
  Public Shared Function CollectionFromTable( Table As DataTable ) As Collections.ObjectModel.ObservableCollection(Of tbCustomerInfoDataRow)
    Dim res = New Collections.ObjectModel.ObservableCollection(Of tbCustomerInfoDataRow)
    For Each row As DataRow In Table.Rows()
      res.Add(New tbCustomerInfoDataRow(row))
    Next row
    Return res
  End Function

  ''' <summary>
  ''' A Nothing row gives Nothing instead of a wrapper around no row, so OpenByGUIDCustomer passes a
  ''' missing lookup result straight through.
  ''' </summary>
  Public Shared Function FromDataRow( Row As DataRow ) As tbCustomerInfoDataRow
    If(Row Is Nothing) Then Return Nothing
    Return New tbCustomerInfoDataRow(Row)
  End Function

  ''' <summary>
  ''' Makes a new private one-row table and sets its key through the GUIDCustomer setter; nothing is
  ''' read from the database.
  ''' </summary>
  Public Sub New( Connections As Connections, ByVal GUIDCustomer As String )
    Me.New()

    Me.GUIDCustomer = GUIDCustomer
  End Sub

  ''' <summary>
  ''' Asks for all columns with "*" and wraps the resulting row, or returns Nothing when the lookup
  ''' gives none.
  ''' </summary>
  Public Shared Function OpenByGUIDCustomer( Connections As Connections, ByVal GUIDCustomer As String ) As tbCustomerInfoDataRow
    Return FromDataRow(OpenDataRowByGUIDCustomer(Connections, "*", GUIDCustomer))
  End Function

  Public Shared Function OpenDataRowByGUIDCustomer( Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String ) As DataRow
    Return Connections.ReturnDataRow( GetOpenByGUIDCustomerQuery( Connections, Columns, GUIDCustomer ), TABLE_NAME )
  End Function

  Public Shared Function OpenDataTableByGUIDCustomer( Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String ) As DataTable
    Return Connections.ReturnDataTable( GetOpenByGUIDCustomerQuery( Connections, Columns, GUIDCustomer ), TABLE_NAME, False )
  End Function

  Public Shared Function GetOpenByGUIDCustomerQuery( Connections As Connections, ByVal Columns As String, ByVal GUIDCustomer As String ) As String
    ' The Columns text goes into the statement as given; with "*" the result starts "Select * From
    ' [tbCustomerInfo] Where [GUIDCustomer]", followed by whatever SQLIsEqualTo returns for the
    ' key.
    Return "Select " & Columns & " From [tbCustomerInfo] Where [GUIDCustomer]" & TableRow.SQLIsEqualTo(GUIDCustomer) & "" ''if value is NULl, []= NULL will always return false
  End Function

  Public Overridable Property GUIDCustomer() As String
    Get
      ' Concatenating with "" turns a Nothing or DBNull result into an empty string, so the string
      ' getters return "" rather than Nothing for an empty column.
      Return "" & Common.ToAdodbGuid(m__Row("GUIDCustomer"))
    End Get

    Set(ByVal value As String)
      ' The text is converted by ToAdoDotNetGuid before storage because the column is typed Guid;
      ' GUIDBranch, GUIDPartner, GUIDReferredBy and GUIDTemplate use the same pair of conversions.
      m__Row("GUIDCustomer") = Common.ToAdoDotNetGuid(value)
    End Set
  End Property

  Public Overridable Property WebAddress() As String
    Get
      Return "" & m__Row("WebAddress")
    End Get

    Set(ByVal value As String)
      ' WebAddress and InvoiceText are the only text columns stored without truncation.
      m__Row("WebAddress") = value
    End Set
  End Property

  Public Overridable Property DateOpened() As Object
    Get
      ' Typed Object so that an empty column can come back through NothingIfNull instead of a
      ' DateTime.
      return Common.NothingIfNull(m__Row("DateOpened"))
    End Get

    Set(ByVal value As Object)
      ' The value passes through TableRow.DateOrEmpty, which also receives the table and column
      ' names, before it is stored.
      m__Row("DateOpened") = TableRow.DateOrEmpty(value, TABLE_NAME, "DateOpened")
    End Set
  End Property

  Public Overridable Property LastCreditReview() As Object
    Get
      return Common.NothingIfNull(m__Row("LastCreditReview"))
    End Get

    Set(ByVal value As Object)
      m__Row("LastCreditReview") = TableRow.DateOrEmpty(value, TABLE_NAME, "LastCreditReview")
    End Set
  End Property

  Public Overridable Property OwnershipStyle() As String
    Get
      Return "" & m__Row("OwnershipStyle")
    End Get

    Set(ByVal value As String)
      ' Left cuts the text to 15 characters, so a 20-character value keeps only its first 15; the
      ' other text setters do the same with their own limits.
      m__Row("OwnershipStyle") = Left(value, 15)
    End Set
  End Property

  Public Overridable Property AnnualSales() As Object
    Get
      return Common.NothingIfNull(m__Row("AnnualSales"))
    End Get

    Set(ByVal value As Object)
      ' The value passes through TableRow.NumericOrEmpty before storage in the Decimal column.
      m__Row("AnnualSales") = TableRow.NumericOrEmpty(value, TABLE_NAME, "AnnualSales")
    End Set
  End Property

  Public Overridable Property CreditRating() As String
    Get
      Return "" & m__Row("CreditRating")
    End Get

    Set(ByVal value As String)
      m__Row("CreditRating") = Left(value, 25)
    End Set
  End Property

  Public Overridable Property CreditRatingSource() As String
    Get
      Return "" & m__Row("CreditRatingSource")
    End Get

    Set(ByVal value As String)
      m__Row("CreditRatingSource") = Left(value, 25)
    End Set
  End Property

  Public Overridable Property ClosingAgeHistory() As String
    Get
      Return "" & m__Row("ClosingAgeHistory")
    End Get

    Set(ByVal value As String)
      m__Row("ClosingAgeHistory") = Left(value, 12)
    End Set
  End Property

  Public Overridable Property PriceCode() As String
    Get
      Return "" & m__Row("PriceCode")
    End Get

    Set(ByVal value As String)
      ' Keeps at most three characters, so "ABCD" is stored as "ABC".
      m__Row("PriceCode") = Left(value, 3)
    End Set
  End Property

  Public Overridable Property TradeDiscountPct() As Object
    Get
      return Common.NothingIfNull(m__Row("TradeDiscountPct"))
    End Get

    Set(ByVal value As Object)
      m__Row("TradeDiscountPct") = TableRow.NumericOrEmpty(value, TABLE_NAME, "TradeDiscountPct")
    End Set
  End Property

  Public Overridable Property InvoiceText() As String
    Get
      Return "" & m__Row("InvoiceText")
    End Get

    Set(ByVal value As String)
      m__Row("InvoiceText") = value
    End Set
  End Property

  Public Overridable Property Login() As String
    Get
      Return "" & m__Row("Login")
    End Get

    Set(ByVal value As String)
      m__Row("Login") = Left(value, 99)
    End Set
  End Property

  Public Overridable Property Password() As String
    Get
      Return "" & m__Row("Password")
    End Get

    Set(ByVal value As String)
      m__Row("Password") = Left(value, 25)
    End Set
  End Property

  Public Overridable Property DefaultReference() As String
    Get
      Return "" & m__Row("DefaultReference")
    End Get

    Set(ByVal value As String)
      m__Row("DefaultReference") = Left(value, 30)
    End Set
  End Property

  Public Overridable Property DefaultReference2() As String
    Get
      Return "" & m__Row("DefaultReference2")
    End Get

    Set(ByVal value As String)
      m__Row("DefaultReference2") = Left(value, 30)
    End Set
  End Property

  Public Overridable Property AlternateCustomerID() As String
    Get
      Return "" & m__Row("AlternateCustomerID")
    End Get

    Set(ByVal value As String)
      m__Row("AlternateCustomerID") = Left(value, 30)
    End Set
  End Property

  Public Overridable Property GUIDBranch() As String
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDBranch"))
    End Get

    Set(ByVal value As String)
      m__Row("GUIDBranch") = Common.ToAdoDotNetGuid(value)
    End Set
  End Property

  Public Overridable Property MarketingCode() As String
    Get
      Return "" & m__Row("MarketingCode")
    End Get

    Set(ByVal value As String)
      m__Row("MarketingCode") = Left(value, 15)
    End Set
  End Property

  Public Overridable Property GUIDPartner() As String
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDPartner"))
    End Get

    Set(ByVal value As String)
      m__Row("GUIDPartner") = Common.ToAdoDotNetGuid(value)
    End Set
  End Property

  Public Overridable Property GUIDReferredBy() As String
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDReferredBy"))
    End Get

    Set(ByVal value As String)
      m__Row("GUIDReferredBy") = Common.ToAdoDotNetGuid(value)
    End Set
  End Property

  Public Overridable Property ReferredByType() As String
    Get
      Return "" & m__Row("ReferredByType")
    End Get

    Set(ByVal value As String)
      ' Keeps a single character, so "Customer" is stored as "C".
      m__Row("ReferredByType") = Left(value, 1)
    End Set
  End Property

  Public Overridable Property GUIDTemplate() As String
    Get
      Return "" & Common.ToAdodbGuid(m__Row("GUIDTemplate"))
    End Get

    Set(ByVal value As String)
      m__Row("GUIDTemplate") = Common.ToAdoDotNetGuid(value)
    End Set
  End Property

  Public Overridable Property WebCustomerID() As String
    Get
      Return "" & m__Row("WebCustomerID")
    End Get

    Set(ByVal value As String)
      m__Row("WebCustomerID") = Left(value, 41)
    End Set
  End Property

  Public Overridable Property IgnoreOverdueInvoices() As Boolean
    Get
      ' The value from NothingIfNull is converted to Boolean on return, and if it is Nothing, VB
      ' converts that to False.
      Return Common.NothingIfNull(m__Row("IgnoreOverdueInvoices"))
    End Get

    Set(ByVal value As Boolean)
      m__Row("IgnoreOverdueInvoices") = value
    End Set
  End Property

End Class

End Namespace
