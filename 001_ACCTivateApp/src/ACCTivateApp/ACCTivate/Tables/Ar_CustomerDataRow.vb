' Wraps a single DataRow of the Ar_Customer table in typed, overridable properties so callers can
' read and write customer fields without indexing columns by name. Every wrapper works through the
' inherited m__Row field: the constructors either create a fresh row (adding it to a table) or
' adopt an existing one, and each property getter and setter then reads or writes one cell of that
' row. String properties turn a stored DBNull into an empty string on read and cut the value to a
' fixed length on write. The other properties send values through the shared NothingIfNull,
' NumericOrEmpty, BooleanOrEmpty and DateOrEmpty helpers. Schemas come either from NewTable's
' hand-built column list or from an empty query against the database, and GenerateUpdateStatement
' hands the row to SQLModifyGenerator.
Imports System.Collections.ObjectModel

Namespace ACCTivateApp.ACCTivate.Tables
    Public Class Ar_CustomerDataRow
        Inherits TableRow
        ''' <summary>
        ''' Bracketed, comma-separated column list, in the same order that NewTable adds its
        ''' columns, so it can be pasted into a SELECT. When a column is added to or removed from
        ''' NewTable or the properties, this string must be edited to match, since nothing here
        ''' checks that the two agree.
        ''' </summary>
        Public Const SmallColumns As String = "[CustId], [Method], [TypeId], [Name], [Address], [Address2], [City], [State], [Zip], [Country], [PhoneType], [Phone], [PhoneDesc], [Phone2Type], [Phone2], [Phone2Desc], [Phone3Type], [Phone3], [Phone3Desc], [Phone4Type], [Phone4], [Phone4Desc], [ARAcntId], [SellerId], [TaxStSale], [TaxCntySale], [TaxMunSale], [TaxStExc], [TaxFedExc], [TaxStMisc], [TaxMunMisc], [TaxFedMisc], [FEIN], [StateSalesTaxId], [CntySalesTaxId], [MunSalesTaxId], [StateExciseId], [FedExciseId], [MiscStateTaxId], [MiscMunTaxId], [MiscFedTaxId], [FinanceChg], [TermsCode], [HighBalance], [HighBalanceDate], [LocationId], [PrintStmt], [CreditLimit], [CreditHold], [OverdueInvoices], [BalDue], [Status], [EMailAddress], [CreatedBy], [CreatedDate], [UpdatedBy], [UpdatedDate], [CustPriceCatID], [PartialShip], [TransClass1], [TransClass2], [SortName], [VELVATRAPriceCode], [SalesAccount], [COGSAccount], [EFTStatus], [Routing], [BankAccount], [BankActType], [AutoCreatePymt], [Unused]"
        ''' <summary>
        ''' The one table name used everywhere in this class: it names the DataTable built by
        ''' NewTable, is passed to SQLModifyGenerator.Generate, and is given to the value helpers
        ''' along with each column name.
        ''' </summary>
        Private Const TABLE_NAME As String = "Ar_Customer"

        ''' <summary>
        ''' Builds the schema in memory with no database round trip. Only column names and .NET
        ''' types are set, with no MaxLength, key or AllowDBNull changes, so every column accepts
        ''' DBNull. The only length limits are the Left calls in the string setters. Every column a
        ''' property touches must exist here by exactly that name, or the accessor throws when it is
        ''' used.
        ''' </summary>
        Public Shared Function NewTable() As DataTable
            Dim Result As New DataTable(TABLE_NAME)

            Result.Columns.Add("CustId", GetType(String))
            Result.Columns.Add("Method", GetType(Integer))
            Result.Columns.Add("TypeId", GetType(String))
            Result.Columns.Add("Name", GetType(String))
            Result.Columns.Add("Address", GetType(String))
            Result.Columns.Add("Address2", GetType(String))
            Result.Columns.Add("City", GetType(String))
            Result.Columns.Add("State", GetType(String))
            Result.Columns.Add("Zip", GetType(String))
            Result.Columns.Add("Country", GetType(String))
            Result.Columns.Add("PhoneType", GetType(Integer))
            Result.Columns.Add("Phone", GetType(String))
            Result.Columns.Add("PhoneDesc", GetType(String))
            Result.Columns.Add("Phone2Type", GetType(Integer))
            Result.Columns.Add("Phone2", GetType(String))
            Result.Columns.Add("Phone2Desc", GetType(String))
            Result.Columns.Add("Phone3Type", GetType(Integer))
            Result.Columns.Add("Phone3", GetType(String))
            Result.Columns.Add("Phone3Desc", GetType(String))
            Result.Columns.Add("Phone4Type", GetType(Integer))
            Result.Columns.Add("Phone4", GetType(String))
            Result.Columns.Add("Phone4Desc", GetType(String))
            Result.Columns.Add("ARAcntId", GetType(String))
            Result.Columns.Add("SellerId", GetType(String))
            Result.Columns.Add("TaxStSale", GetType(Boolean))
            Result.Columns.Add("TaxCntySale", GetType(Boolean))
            Result.Columns.Add("TaxMunSale", GetType(Boolean))
            Result.Columns.Add("TaxStExc", GetType(Boolean))
            Result.Columns.Add("TaxFedExc", GetType(Boolean))
            Result.Columns.Add("TaxStMisc", GetType(Boolean))
            Result.Columns.Add("TaxMunMisc", GetType(Boolean))
            Result.Columns.Add("TaxFedMisc", GetType(Boolean))
            Result.Columns.Add("FEIN", GetType(String))
            Result.Columns.Add("StateSalesTaxId", GetType(String))
            Result.Columns.Add("CntySalesTaxId", GetType(String))
            Result.Columns.Add("MunSalesTaxId", GetType(String))
            Result.Columns.Add("StateExciseId", GetType(String))
            Result.Columns.Add("FedExciseId", GetType(String))
            Result.Columns.Add("MiscStateTaxId", GetType(String))
            Result.Columns.Add("MiscMunTaxId", GetType(String))
            Result.Columns.Add("MiscFedTaxId", GetType(String))
            ' FinanceChg is typed Double, while HighBalance, CreditLimit and BalDue below are
            ' Decimal, so a value read back from this column is a Double and not a Decimal.
            Result.Columns.Add("FinanceChg", GetType(Double))
            Result.Columns.Add("TermsCode", GetType(String))
            Result.Columns.Add("HighBalance", GetType(Decimal))
            ' Date columns hold DateTime values. Their properties are Object-typed so that an
            ' empty value can stay DBNull instead of being forced to a default date.
            Result.Columns.Add("HighBalanceDate", GetType(Date))
            Result.Columns.Add("LocationId", GetType(String))
            Result.Columns.Add("PrintStmt", GetType(Boolean))
            Result.Columns.Add("CreditLimit", GetType(Decimal))
            Result.Columns.Add("CreditHold", GetType(Boolean))
            Result.Columns.Add("OverdueInvoices", GetType(Boolean))
            Result.Columns.Add("BalDue", GetType(Decimal))
            Result.Columns.Add("Status", GetType(Boolean))
            Result.Columns.Add("EMailAddress", GetType(String))
            Result.Columns.Add("CreatedBy", GetType(String))
            Result.Columns.Add("CreatedDate", GetType(Date))
            Result.Columns.Add("UpdatedBy", GetType(String))
            Result.Columns.Add("UpdatedDate", GetType(Date))
            Result.Columns.Add("CustPriceCatID", GetType(String))
            Result.Columns.Add("PartialShip", GetType(Boolean))
            Result.Columns.Add("TransClass1", GetType(String))
            Result.Columns.Add("TransClass2", GetType(String))
            Result.Columns.Add("SortName", GetType(String))
            Result.Columns.Add("VELVATRAPriceCode", GetType(String))
            Result.Columns.Add("SalesAccount", GetType(String))
            Result.Columns.Add("COGSAccount", GetType(String))
            Result.Columns.Add("EFTStatus", GetType(Integer))
            Result.Columns.Add("Routing", GetType(String))
            Result.Columns.Add("BankAccount", GetType(String))
            Result.Columns.Add("BankActType", GetType(Integer))
            Result.Columns.Add("AutoCreatePymt", GetType(Boolean))
            Result.Columns.Add("Unused", GetType(String))


            Return Result
        End Function

        ''' <summary>
        ''' Gets the schema from the live table instead: the WHERE 1 = 0 condition matches no rows,
        ''' so the returned DataTable has the server's columns and types but is empty. Its columns
        ''' can differ from the hand-built NewTable() if the database schema changes.
        ''' </summary>
        Public Shared Function NewTable(ByVal Session As Session) As DataTable
            Return Session.Connections.ReturnDataTable("SELECT * FROM [Ar_Customer] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ''' <summary>
        ''' Standalone row: builds a private table with NewTable() so the wrapper has a working
        ''' schema even when there is no caller table or database.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Dim x As DataTable = NewTable()
            ' The row has to be added to its table after NewRow. A detached row keeps RowState
            ' Detached and does not appear in the table's Rows. Once added, it is marked Added.
            m__Row = x.NewRow
            x.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Creates the new row in the caller's table, so every wrapper built this way on one table
        ''' ends up in that table's Rows. The table needs columns named as the properties expect,
        ''' for example from either NewTable overload. A missing column only fails when its property
        ''' is used.
        ''' </summary>
        Public Sub New(ByVal Table As DataTable)
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ''' <summary>
        ''' Adopts the given row without copying it: the setters write straight into the caller's
        ''' row, and the change is visible through any other reference to that row. Passing Nothing
        ''' is not checked here, so the first property access would fail. FromDataRow guards against
        ''' that case.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            m__Row = Row
        End Sub

        ''' <summary>
        ''' The AcceptChanges parameter is not used in the body, so whatever the caller passes makes
        ''' no difference to the command produced.
        ''' </summary>
        Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            ' Hands this wrapper, the table name, the literal condition text "1=0" and True to
            ' SQLModifyGenerator.Generate, which builds the SqlCommand. What those last two
            ' arguments mean is decided inside that generator.
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "1=0", True)
        End Function

        ''' <summary>
        ''' Wraps each row of the table in table order, so an empty table gives an empty collection.
        ''' The wrappers share the original rows instead of copying them, so edits made through the
        ''' collection go into the table.
        ''' </summary>
        Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of Ar_CustomerDataRow)
            Dim Result As New ObservableCollection(Of Ar_CustomerDataRow)
            ' Table.Rows still lists rows whose state is Deleted. ADO.NET throws when a current
            ' value of a deleted row is read, so such wrappers fail on their first property read.
            For Each R As DataRow In Table.Rows
                Result.Add(New Ar_CustomerDataRow(R))
            Next

            Return Result
        End Function

        ''' <summary>
        ''' A null-tolerant form of New(Row): a missing row (for example, Nothing from a failed
        ''' lookup) gives Nothing instead of a wrapper whose first property access would throw.
        ''' </summary>
        Public Shared Function FromDataRow(ByVal Row As DataRow) As Ar_CustomerDataRow
            If Row Is Nothing Then
                Return Nothing
            End If

            Return New Ar_CustomerDataRow(Row)
        End Function


        ''' <summary>
        ''' The string properties all follow this pattern. Reading concatenates the cell onto "",
        ''' which Visual Basic's &amp; turns into "" when the cell is DBNull, so these getters never
        ''' return Nothing. Writing passes the value through Left, which keeps at most the given
        ''' number of characters and turns Nothing into "". As a result, these setters can never
        ''' store DBNull.
        ''' </summary>
        Public Overridable Property CustId As String
            Get
                Return "" & m__Row.Item("CustId")
            End Get
            Set(ByVal value As String)
                ' Keeps the first 15 characters: a 19-character id such as "ABCDEFGHIJKLMNOPQRS"
                ' is stored as "ABCDEFGHIJKLMNO". No error is raised, so two longer ids that share
                ' their first 15 characters end up stored as the same value.
                m__Row.Item("CustId") = Left(value, 15)
            End Set
        End Property

        ''' <summary>
        ''' The Object-typed properties follow this pattern. The getter returns whatever
        ''' NothingIfNull makes of the raw cell, so callers must cast the result to the column's
        ''' type. The setter stores whatever the matching helper returns, and it is given the table
        ''' and column names as well as the value.
        ''' </summary>
        Public Overridable Property Method As Object
            Get
                Return NothingIfNull(m__Row.Item("Method"))
            End Get
            Set(ByVal value As Object)
                ' Method is an Integer column in NewTable. ADO.NET converts the helper's result to
                ' the column type on assignment and throws ArgumentException if it cannot be
                ' converted.
                m__Row.Item("Method") = NumericOrEmpty(value, TABLE_NAME, "Method")
            End Set
        End Property

        Public Overridable Property TypeId As String
            Get
                Return "" & m__Row.Item("TypeId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("TypeId") = Left(value, 6)
            End Set
        End Property

        Public Overridable Property Name As String
            Get
                Return "" & m__Row.Item("Name")
            End Get
            Set(ByVal value As String)
                ' Name and the address lines below keep at most 30 characters. A 35-character name
                ' loses its last 5 characters without notice.
                m__Row.Item("Name") = Left(value, 30)
            End Set
        End Property

        Public Overridable Property Address As String
            Get
                Return "" & m__Row.Item("Address")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Address") = Left(value, 30)
            End Set
        End Property

        Public Overridable Property Address2 As String
            Get
                Return "" & m__Row.Item("Address2")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Address2") = Left(value, 30)
            End Set
        End Property

        Public Overridable Property City As String
            Get
                Return "" & m__Row.Item("City")
            End Get
            Set(ByVal value As String)
                ' City and State share a 25-character limit, so a full state name up to that
                ' length fits, not only a two-letter code.
                m__Row.Item("City") = Left(value, 25)
            End Set
        End Property

        Public Overridable Property State As String
            Get
                Return "" & m__Row.Item("State")
            End Get
            Set(ByVal value As String)
                m__Row.Item("State") = Left(value, 25)
            End Set
        End Property

        Public Overridable Property Zip As String
            Get
                Return "" & m__Row.Item("Zip")
            End Get
            Set(ByVal value As String)
                ' Zip keeps 11 characters: "12345-67890X" (12 characters) is stored as
                ' "12345-67890".
                m__Row.Item("Zip") = Left(value, 11)
            End Set
        End Property

        Public Overridable Property Country As String
            Get
                Return "" & m__Row.Item("Country")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Country") = Left(value, 30)
            End Set
        End Property

        Public Overridable Property PhoneType As Object
            Get
                Return NothingIfNull(m__Row.Item("PhoneType"))
            End Get
            Set(ByVal value As Object)
                ' Phone type slots are Integer columns, so the numeric helper's result must fit an
                ' Integer after conversion, or the row assignment throws.
                m__Row.Item("PhoneType") = NumericOrEmpty(value, TABLE_NAME, "PhoneType")
            End Set
        End Property

        Public Overridable Property Phone As String
            Get
                Return "" & m__Row.Item("Phone")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Phone") = Left(value, 30)
            End Set
        End Property

        Public Overridable Property PhoneDesc As String
            Get
                Return "" & m__Row.Item("PhoneDesc")
            End Get
            Set(ByVal value As String)
                ' The phone descriptions keep 20 characters, while the phone numbers themselves
                ' keep 30.
                m__Row.Item("PhoneDesc") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property Phone2Type As Object
            Get
                Return NothingIfNull(m__Row.Item("Phone2Type"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("Phone2Type") = NumericOrEmpty(value, TABLE_NAME, "Phone2Type")
            End Set
        End Property

        Public Overridable Property Phone2 As String
            Get
                Return "" & m__Row.Item("Phone2")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Phone2") = Left(value, 30)
            End Set
        End Property

        Public Overridable Property Phone2Desc As String
            Get
                Return "" & m__Row.Item("Phone2Desc")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Phone2Desc") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property Phone3Type As Object
            Get
                Return NothingIfNull(m__Row.Item("Phone3Type"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("Phone3Type") = NumericOrEmpty(value, TABLE_NAME, "Phone3Type")
            End Set
        End Property

        Public Overridable Property Phone3 As String
            Get
                Return "" & m__Row.Item("Phone3")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Phone3") = Left(value, 30)
            End Set
        End Property

        Public Overridable Property Phone3Desc As String
            Get
                Return "" & m__Row.Item("Phone3Desc")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Phone3Desc") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property Phone4Type As Object
            Get
                Return NothingIfNull(m__Row.Item("Phone4Type"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("Phone4Type") = NumericOrEmpty(value, TABLE_NAME, "Phone4Type")
            End Set
        End Property

        Public Overridable Property Phone4 As String
            Get
                Return "" & m__Row.Item("Phone4")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Phone4") = Left(value, 30)
            End Set
        End Property

        Public Overridable Property Phone4Desc As String
            Get
                Return "" & m__Row.Item("Phone4Desc")
            End Get
            Set(ByVal value As String)
                m__Row.Item("Phone4Desc") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property ARAcntId As String
            Get
                Return "" & m__Row.Item("ARAcntId")
            End Get
            Set(ByVal value As String)
                ' Account ids, like SalesAccount and COGSAccount below, allow 24 characters.
                m__Row.Item("ARAcntId") = Left(value, 24)
            End Set
        End Property

        Public Overridable Property SellerId As String
            Get
                Return "" & m__Row.Item("SellerId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("SellerId") = Left(value, 6)
            End Set
        End Property

        ''' <summary>
        ''' The tax flags store what BooleanOrEmpty returns in a Boolean column. A result that
        ''' ADO.NET cannot convert to Boolean throws ArgumentException on assignment.
        ''' </summary>
        Public Overridable Property TaxStSale As Object
            Get
                Return NothingIfNull(m__Row.Item("TaxStSale"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("TaxStSale") = BooleanOrEmpty(value, TABLE_NAME, "TaxStSale")
            End Set
        End Property

        Public Overridable Property TaxCntySale As Object
            Get
                Return NothingIfNull(m__Row.Item("TaxCntySale"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("TaxCntySale") = BooleanOrEmpty(value, TABLE_NAME, "TaxCntySale")
            End Set
        End Property

        Public Overridable Property TaxMunSale As Object
            Get
                Return NothingIfNull(m__Row.Item("TaxMunSale"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("TaxMunSale") = BooleanOrEmpty(value, TABLE_NAME, "TaxMunSale")
            End Set
        End Property

        Public Overridable Property TaxStExc As Object
            Get
                Return NothingIfNull(m__Row.Item("TaxStExc"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("TaxStExc") = BooleanOrEmpty(value, TABLE_NAME, "TaxStExc")
            End Set
        End Property

        Public Overridable Property TaxFedExc As Object
            Get
                Return NothingIfNull(m__Row.Item("TaxFedExc"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("TaxFedExc") = BooleanOrEmpty(value, TABLE_NAME, "TaxFedExc")
            End Set
        End Property

        Public Overridable Property TaxStMisc As Object
            Get
                Return NothingIfNull(m__Row.Item("TaxStMisc"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("TaxStMisc") = BooleanOrEmpty(value, TABLE_NAME, "TaxStMisc")
            End Set
        End Property

        Public Overridable Property TaxMunMisc As Object
            Get
                Return NothingIfNull(m__Row.Item("TaxMunMisc"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("TaxMunMisc") = BooleanOrEmpty(value, TABLE_NAME, "TaxMunMisc")
            End Set
        End Property

        Public Overridable Property TaxFedMisc As Object
            Get
                Return NothingIfNull(m__Row.Item("TaxFedMisc"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("TaxFedMisc") = BooleanOrEmpty(value, TABLE_NAME, "TaxFedMisc")
            End Set
        End Property

        Public Overridable Property FEIN As String
            Get
                Return "" & m__Row.Item("FEIN")
            End Get
            Set(ByVal value As String)
                ' FEIN keeps 11 characters, so any formatting characters the caller includes count
                ' toward that limit.
                m__Row.Item("FEIN") = Left(value, 11)
            End Set
        End Property

        Public Overridable Property StateSalesTaxId As String
            Get
                Return "" & m__Row.Item("StateSalesTaxId")
            End Get
            Set(ByVal value As String)
                ' Each tax registration id below keeps 20 characters.
                m__Row.Item("StateSalesTaxId") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property CntySalesTaxId As String
            Get
                Return "" & m__Row.Item("CntySalesTaxId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("CntySalesTaxId") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property MunSalesTaxId As String
            Get
                Return "" & m__Row.Item("MunSalesTaxId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("MunSalesTaxId") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property StateExciseId As String
            Get
                Return "" & m__Row.Item("StateExciseId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("StateExciseId") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property FedExciseId As String
            Get
                Return "" & m__Row.Item("FedExciseId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("FedExciseId") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property MiscStateTaxId As String
            Get
                Return "" & m__Row.Item("MiscStateTaxId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("MiscStateTaxId") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property MiscMunTaxId As String
            Get
                Return "" & m__Row.Item("MiscMunTaxId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("MiscMunTaxId") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property MiscFedTaxId As String
            Get
                Return "" & m__Row.Item("MiscFedTaxId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("MiscFedTaxId") = Left(value, 20)
            End Set
        End Property

        Public Overridable Property FinanceChg As Object
            Get
                Return NothingIfNull(m__Row.Item("FinanceChg"))
            End Get
            Set(ByVal value As Object)
                ' Stored in a Double column, so a Decimal handed in is converted to Double on
                ' assignment and can lose precision beyond what Double represents.
                m__Row.Item("FinanceChg") = NumericOrEmpty(value, TABLE_NAME, "FinanceChg")
            End Set
        End Property

        Public Overridable Property TermsCode As String
            Get
                Return "" & m__Row.Item("TermsCode")
            End Get
            Set(ByVal value As String)
                m__Row.Item("TermsCode") = Left(value, 6)
            End Set
        End Property

        Public Overridable Property HighBalance As Object
            Get
                Return NothingIfNull(m__Row.Item("HighBalance"))
            End Get
            Set(ByVal value As Object)
                ' HighBalance is a Decimal column. Decimal does not have the rounding of the
                ' Double FinanceChg column above.
                m__Row.Item("HighBalance") = NumericOrEmpty(value, TABLE_NAME, "HighBalance")
            End Set
        End Property

        Public Overridable Property HighBalanceDate As Object
            Get
                Return NothingIfNull(m__Row.Item("HighBalanceDate"))
            End Get
            Set(ByVal value As Object)
                ' Dates go through DateOrEmpty and are stored in a DateTime column. A result that
                ' cannot convert to DateTime makes the assignment throw.
                m__Row.Item("HighBalanceDate") = DateOrEmpty(value, TABLE_NAME, "HighBalanceDate")
            End Set
        End Property

        Public Overridable Property LocationId As String
            Get
                Return "" & m__Row.Item("LocationId")
            End Get
            Set(ByVal value As String)
                m__Row.Item("LocationId") = Left(value, 6)
            End Set
        End Property

        Public Overridable Property PrintStmt As Object
            Get
                Return NothingIfNull(m__Row.Item("PrintStmt"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("PrintStmt") = BooleanOrEmpty(value, TABLE_NAME, "PrintStmt")
            End Set
        End Property

        Public Overridable Property CreditLimit As Object
            Get
                Return NothingIfNull(m__Row.Item("CreditLimit"))
            End Get
            Set(ByVal value As Object)
                ' Stored as Decimal, like HighBalance and BalDue. Nothing in this class compares
                ' CreditLimit with BalDue or enforces CreditHold from them; these are plain field
                ' writes.
                m__Row.Item("CreditLimit") = NumericOrEmpty(value, TABLE_NAME, "CreditLimit")
            End Set
        End Property

        Public Overridable Property CreditHold As Object
            Get
                Return NothingIfNull(m__Row.Item("CreditHold"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("CreditHold") = BooleanOrEmpty(value, TABLE_NAME, "CreditHold")
            End Set
        End Property

        Public Overridable Property OverdueInvoices As Object
            Get
                Return NothingIfNull(m__Row.Item("OverdueInvoices"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("OverdueInvoices") = BooleanOrEmpty(value, TABLE_NAME, "OverdueInvoices")
            End Set
        End Property

        Public Overridable Property BalDue As Object
            Get
                Return NothingIfNull(m__Row.Item("BalDue"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("BalDue") = NumericOrEmpty(value, TABLE_NAME, "BalDue")
            End Set
        End Property

        Public Overridable Property Status As Object
            Get
                Return NothingIfNull(m__Row.Item("Status"))
            End Get
            Set(ByVal value As Object)
                ' Status is a Boolean column here, not a code or text value, so it can hold only
                ' true, false or DBNull.
                m__Row.Item("Status") = BooleanOrEmpty(value, TABLE_NAME, "Status")
            End Set
        End Property

        Public Overridable Property EMailAddress As String
            Get
                Return "" & m__Row.Item("EMailAddress")
            End Get
            Set(ByVal value As String)
                ' Keeps 60 characters. No format check is done, so any text up to that length is
                ' accepted.
                m__Row.Item("EMailAddress") = Left(value, 60)
            End Set
        End Property

        Public Overridable Property CreatedBy As String
            Get
                Return "" & m__Row.Item("CreatedBy")
            End Get
            Set(ByVal value As String)
                ' CreatedBy and UpdatedBy keep only 3 characters: "ABCD" is stored as "ABC".
                m__Row.Item("CreatedBy") = Left(value, 3)
            End Set
        End Property

        Public Overridable Property CreatedDate As Object
            Get
                Return NothingIfNull(m__Row.Item("CreatedDate"))
            End Get
            Set(ByVal value As Object)
                ' Nothing in this class fills CreatedDate or UpdatedDate automatically. They
                ' change only when a caller assigns them.
                m__Row.Item("CreatedDate") = DateOrEmpty(value, TABLE_NAME, "CreatedDate")
            End Set
        End Property

        Public Overridable Property UpdatedBy As String
            Get
                Return "" & m__Row.Item("UpdatedBy")
            End Get
            Set(ByVal value As String)
                m__Row.Item("UpdatedBy") = Left(value, 3)
            End Set
        End Property

        Public Overridable Property UpdatedDate As Object
            Get
                Return NothingIfNull(m__Row.Item("UpdatedDate"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("UpdatedDate") = DateOrEmpty(value, TABLE_NAME, "UpdatedDate")
            End Set
        End Property

        Public Overridable Property CustPriceCatID As String
            Get
                Return "" & m__Row.Item("CustPriceCatID")
            End Get
            Set(ByVal value As String)
                ' The price category and the two transaction class codes keep 6 characters, the
                ' same as the other short code fields such as TypeId, SellerId, TermsCode and
                ' LocationId.
                m__Row.Item("CustPriceCatID") = Left(value, 6)
            End Set
        End Property

        Public Overridable Property PartialShip As Object
            Get
                Return NothingIfNull(m__Row.Item("PartialShip"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("PartialShip") = BooleanOrEmpty(value, TABLE_NAME, "PartialShip")
            End Set
        End Property

        Public Overridable Property TransClass1 As String
            Get
                Return "" & m__Row.Item("TransClass1")
            End Get
            Set(ByVal value As String)
                m__Row.Item("TransClass1") = Left(value, 6)
            End Set
        End Property

        Public Overridable Property TransClass2 As String
            Get
                Return "" & m__Row.Item("TransClass2")
            End Get
            Set(ByVal value As String)
                m__Row.Item("TransClass2") = Left(value, 6)
            End Set
        End Property

        Public Overridable Property SortName As String
            Get
                Return "" & m__Row.Item("SortName")
            End Get
            Set(ByVal value As String)
                ' SortName has the same 30-character limit as Name, so a name copied into it keeps
                ' the same cut.
                m__Row.Item("SortName") = Left(value, 30)
            End Set
        End Property

        Public Overridable Property VELVATRAPriceCode As String
            Get
                Return "" & m__Row.Item("VELVATRAPriceCode")
            End Get
            Set(ByVal value As String)
                ' Keeps 10 characters.
                m__Row.Item("VELVATRAPriceCode") = Left(value, 10)
            End Set
        End Property

        Public Overridable Property SalesAccount As String
            Get
                Return "" & m__Row.Item("SalesAccount")
            End Get
            Set(ByVal value As String)
                m__Row.Item("SalesAccount") = Left(value, 24)
            End Set
        End Property

        Public Overridable Property COGSAccount As String
            Get
                Return "" & m__Row.Item("COGSAccount")
            End Get
            Set(ByVal value As String)
                m__Row.Item("COGSAccount") = Left(value, 24)
            End Set
        End Property

        Public Overridable Property EFTStatus As Object
            Get
                Return NothingIfNull(m__Row.Item("EFTStatus"))
            End Get
            Set(ByVal value As Object)
                ' EFTStatus and BankActType are Integer columns fed through the numeric helper, so
                ' they are stored as whole numbers after conversion, not as text.
                m__Row.Item("EFTStatus") = NumericOrEmpty(value, TABLE_NAME, "EFTStatus")
            End Set
        End Property

        Public Overridable Property Routing As String
            Get
                Return "" & m__Row.Item("Routing")
            End Get
            Set(ByVal value As String)
                ' Routing keeps 9 characters. Longer input is cut without notice instead of being
                ' rejected.
                m__Row.Item("Routing") = Left(value, 9)
            End Set
        End Property

        Public Overridable Property BankAccount As String
            Get
                Return "" & m__Row.Item("BankAccount")
            End Get
            Set(ByVal value As String)
                ' BankAccount keeps 17 characters. Extra characters are dropped without notice.
                m__Row.Item("BankAccount") = Left(value, 17)
            End Set
        End Property

        Public Overridable Property BankActType As Object
            Get
                Return NothingIfNull(m__Row.Item("BankActType"))
            End Get
            Set(ByVal value As Object)
                m__Row.Item("BankActType") = NumericOrEmpty(value, TABLE_NAME, "BankActType")
            End Set
        End Property

        Public Overridable Property AutoCreatePymt As Object
            Get
                Return NothingIfNull(m__Row.Item("AutoCreatePymt"))
            End Get
            Set(ByVal value As Object)
                ' Stored in a Boolean column through BooleanOrEmpty, like the other flags.
                m__Row.Item("AutoCreatePymt") = BooleanOrEmpty(value, TABLE_NAME, "AutoCreatePymt")
            End Set
        End Property

        Public Overridable Property Unused As String
            Get
                Return "" & m__Row.Item("Unused")
            End Get
            Set(ByVal value As String)
                ' The longest string limit in the class, at 99 characters. Like every string
                ' property, assigning Nothing stores "" and never DBNull.
                m__Row.Item("Unused") = Left(value, 99)
            End Set
        End Property
    End Class
End Namespace
