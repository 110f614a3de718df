' Wraps rows of two EDI tables, tbEDIAdditionalInformation and tbEDIDiscountsAndCharges, in typed
' classes whose properties read and write one System.Data.DataRow held in the m__Row field. Each
' class gets its row by building an empty table, either from a hand-written column list or from a
' zero-row database query, or by looking rows up by its own GUID key or by GUIDLink; FromDataRow
' turns a lookup result into a wrapper. Property setters trim strings to fixed widths and pass
' GUIDs and numbers through shared conversion helpers before storing them. SQLModifyGenerator
' turns a row's changes into a SqlCommand whose condition matches the row's GUID key column.
Option Explicit On

Imports ACCTivateApp


#Region "DataObjects"
Namespace ACCTivateApp.ACCTivate.Tables
#Region "Rows"

	'''* ********************************************* *
	''' <Summary>
	''' Represents one row of [tbEDIAdditionalInformation]
	''' </Summary>
	'''* ********************************************* *
	Public Class tbEDIAdditionalInformationDataRow
		Inherits TableRow
		''' <summary>List of simple columns excluding calculated columns.</summary>
		Public Const SmallColumns As String = "[GUIDAdditionalInformation], [GUIDLink], [InformationType], [ID], [SortOrder]"
		''' <summary>
		''' Used as the DataTable name and passed to every row, table and update-statement call. The
		''' SQL text in this class writes [tbEDIAdditionalInformation] out separately, so renaming
		''' the table means changing both.
		''' </summary>
		Private Const TABLE_NAME As String = "tbEDIAdditionalInformation"

		''' <Summary>Generates a completely empty datatable with all the columns needed to make a tbEDIAdditionalInformationDataRow, but without data or a Connection object.</Summary>
		Public Shared Function NewTable() As DataTable
			' Builds the schema offline, with no database round trip. Only the key GUID
			' (Guid.Empty) and InformationType ("") get defaults, so a fresh row starts with those
			' values and DBNull in every other column. Value is created here even though
			' SmallColumns leaves it out.
			Dim M__Table As New DataTable(TABLE_NAME)
			M__Table.Columns.Add("GUIDAdditionalInformation", GetType(Guid))
			M__Table.Columns("GUIDAdditionalInformation").DefaultValue = Guid.Empty
			M__Table.Columns.Add("GUIDLink", GetType(Guid))
			M__Table.Columns.Add("InformationType", GetType(String))
			M__Table.Columns("InformationType").DefaultValue = ""
			M__Table.Columns.Add("ID", GetType(String))
			M__Table.Columns.Add("SortOrder", GetType(Integer))
			M__Table.Columns.Add("Value", GetType(String))
			Return M__Table
		End Function

		''' <Summary>Generates an empty typed datatable with all the simple columns needed to make a tbEDIAdditionalInformationDataRow, but without calculated fields or a Connection object.</Summary>
		Public Shared Function NewTable(ByVal Session As Session) As DataTable
			' The condition 1 = 0 matches no row, so the table comes back with the database's
			' column layout and zero rows.
			Return Session.Connections.ReturnDataTable("SELECT * FROM [tbEDIAdditionalInformation] WHERE 1 = 0", TABLE_NAME, False)
		End Function

		''' <summary>Creates a new tbEDIAdditionalInformationDataRow with a live Data.DataRow which already exists in an empty Data.DataTable.</summary>
		Public Sub New()
			' NewRow only creates a detached row; adding it to the table puts it in the Added
			' state, where the column defaults apply and the row belongs to a table.
			Dim M__Table = tbEDIAdditionalInformationDataRow.NewTable
			Me.m__Row = M__Table.NewRow
			M__Table.Rows.Add(Me.m__Row)
		End Sub

		''' <summary>Creates a new tbEDIAdditionalInformationDataRow with a live Data.DataRow which already exists in the given Data.DataTable.</summary>
		Public Sub New(ByVal Table As DataTable)
			' The given table must contain the columns the properties use, or reading or writing
			' those properties throws when the DataRow indexer cannot find the column.
			Me.m__Row = Table.NewRow
			Table.Rows.Add(Me.m__Row)
		End Sub

		''' <summary>Creates a new tbEDIAdditionalInformationDataRow which points to the existing System.Data.DataRow provided.</summary>
		Public Sub New(ByVal Row As DataRow)
			' Keeps a reference to the caller's row and copies nothing, so property writes change
			' that DataRow directly.
			Me.m__Row = Row
		End Sub

		''' <summary>
		''' Builds the command from this wrapper, using the row's current GUIDAdditionalInformation
		''' value after [GUIDAdditionalInformation] as the row's match condition.
		''' </summary>
		Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As Data.SqlClient.SqlCommand
			Return SQLModifyGenerator.Generate(Me, TABLE_NAME, ("[GUIDAdditionalInformation]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(Me.m__Row, "GUIDAdditionalInformation"))), AcceptChanges)
		End Function

		''' <summary>
		''' Shared form of GenerateUpdateStatement for a bare DataRow with no wrapper; the parameter
		''' named m__Row is just the argument here.
		''' </summary>
		Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As Data.SqlClient.SqlCommand
			Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, ("[GUIDAdditionalInformation]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDAdditionalInformation"))), AcceptChanges)
		End Function

		''' <summary>
		''' Appends to the caller's list rather than returning a new one, so several tables can feed
		''' one batch.
		''' </summary>
		Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As System.Collections.ArrayList, Optional ByVal AcceptChanges As Boolean = False)
			Dim M__CurrentRow As DataRow

			For Each M__CurrentRow In Table.Rows
				Dim Statement = GenerateUpdateStatementForRow(M__CurrentRow, AcceptChanges)
				' A row for which the generator returns Nothing adds nothing, so the list can grow
				' by fewer items than Table.Rows holds.
				If (Statement IsNot Nothing) Then
					Statements.Add(Statement)
				End If
			Next
		End Sub

		''' <summary>
		''' Makes one wrapper per row in table order, each sharing its DataRow. An empty table gives
		''' an empty collection, and rows added to the table later do not appear in it.
		''' </summary>
		Public Shared Function CollectionFromTable(ByVal Table As DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbEDIAdditionalInformationDataRow)
			Dim CurrentRow As DataRow
			Dim ReturnValue As New System.Collections.ObjectModel.ObservableCollection(Of tbEDIAdditionalInformationDataRow)

			For Each CurrentRow In Table.Rows
				ReturnValue.Add(New tbEDIAdditionalInformationDataRow(CurrentRow))
			Next

			Return ReturnValue
		End Function

		Public Shared Function FromDataRow(ByVal Row As DataRow) As tbEDIAdditionalInformationDataRow
			' Passes a failed lookup through as Nothing instead of wrapping a missing row, so the
			' Open methods return Nothing when no row is found.
			If Row Is Nothing Then Return Nothing
			Return New tbEDIAdditionalInformationDataRow(Row)
		End Function


		''' <summary>Creates a new tbEDIAdditionalInformationDataRow with a live System.Data.DataRow which already exists in an empty Data.DataTable.</summary>
		Public Sub New(ByVal Connections As Connections, ByVal GUIDAdditionalInformation As String)
			' Runs the parameterless constructor first, so the key is written into a new row in
			' its own private table with no database read.
			Me.New()
			Me.GUIDAdditionalInformation = GUIDAdditionalInformation
		End Sub

		Public Shared Function OpenByGUIDAdditionalInformation(ByVal Connections As Connections, ByVal GUIDAdditionalInformation As String) As tbEDIAdditionalInformationDataRow
			' Selects every column ("*") and wraps the single row returned, or gives Nothing.
			Return FromDataRow(OpenDataRowByGUIDAdditionalInformation(Connections, "*", GUIDAdditionalInformation))
		End Function

		Public Shared Function OpenDataRowByGUIDAdditionalInformation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDAdditionalInformation As String) As DataRow
			' Single-row lookup on the primary GUID; the query text comes from
			' GetOpenByGUIDAdditionalInformationQuery, so the row and table forms always run the
			' same SQL.
			Return Connections.ReturnDataRow(GetOpenByGUIDAdditionalInformationQuery(Connections, Columns, GUIDAdditionalInformation), TABLE_NAME)
		End Function

		Public Shared Function OpenDataTableByGUIDAdditionalInformation(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDAdditionalInformation As String) As DataTable
			Return Connections.ReturnDataTable(GetOpenByGUIDAdditionalInformationQuery(Connections, Columns, GUIDAdditionalInformation), TABLE_NAME, False)
		End Function

		Public Shared Function GetOpenByGUIDAdditionalInformationQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDAdditionalInformation As String) As String
			' Columns is put into the SQL as given. For example, Columns "[ID], [Value]" gives
			' "Select [ID], [Value] From [tbEDIAdditionalInformation] Where
			' [GUIDAdditionalInformation]" followed by whatever SQLIsEqualTo returns for the key.
			' The trailing "" adds nothing.
			Return "Select " & Columns & " From [tbEDIAdditionalInformation] Where [GUIDAdditionalInformation]" & SQLIsEqualTo(GUIDAdditionalInformation) & ""
		End Function

		''' <summary>
		''' Returns a table because many rows can share one GUIDLink; there is no single-row form
		''' for this key.
		''' </summary>
		Public Shared Function OpenDataTableByGUIDLink(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLink As String) As DataTable
			Return Connections.ReturnDataTable(GetOpenByGUIDLinkQuery(Connections, Columns, GUIDLink), TABLE_NAME, False)
		End Function

		Public Shared Function GetOpenByGUIDLinkQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLink As String) As String
			Return "Select " & Columns & " From [tbEDIAdditionalInformation] Where [GUIDLink]" & SQLIsEqualTo(GUIDLink) & ""
		End Function


		''' <summary>
		''' Looks up one row by three values, which must all match.
		''' </summary>
		Public Shared Function OpenByGUIDLinkInformationTypeID(ByVal Connections As Connections, ByVal GUIDLink As String, ByVal InformationType As String, ByVal ID As String) As tbEDIAdditionalInformationDataRow
			Return FromDataRow(OpenDataRowByGUIDLinkInformationTypeID(Connections, "*", GUIDLink, InformationType, ID))
		End Function

		Public Shared Function OpenDataRowByGUIDLinkInformationTypeID(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLink As String, ByVal InformationType As String, ByVal ID As String) As DataRow
			Return Connections.ReturnDataRow(GetOpenByGUIDLinkInformationTypeIDQuery(Connections, Columns, GUIDLink, InformationType, ID), TABLE_NAME)
		End Function

		Public Shared Function OpenDataTableByGUIDLinkInformationTypeID(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLink As String, ByVal InformationType As String, ByVal ID As String) As DataTable
			Return Connections.ReturnDataTable(GetOpenByGUIDLinkInformationTypeIDQuery(Connections, Columns, GUIDLink, InformationType, ID), TABLE_NAME, False)
		End Function

		Public Shared Function GetOpenByGUIDLinkInformationTypeIDQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLink As String, ByVal InformationType As String, ByVal ID As String) As String
			' Joins three equality tests with And. Each value goes through SQLIsEqualTo
			' separately, so every comparison is built the same way.
			Return "Select " & Columns & " From [tbEDIAdditionalInformation] Where [GUIDLink]" & SQLIsEqualTo(GUIDLink) & " And [InformationType]" & SQLIsEqualTo(InformationType) & " And [ID]" & SQLIsEqualTo(ID) & ""
		End Function

        Public Overridable Property GUIDAdditionalInformation() As String
            Get
                ' Concatenating with "" makes the result a String whatever the helper returns.
                Return "" & ToAdodbGuid(m__Row("GUIDAdditionalInformation"))
            End Get
            Set(ByVal Value As String)
                ' The string passes through ToAdoDotNetGuid before it reaches the Guid-typed
                ' column.
                Me.m__Row("GUIDAdditionalInformation") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property GUIDLink() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDLink"))
            End Get
            Set(ByVal Value As String)
                Me.m__Row("GUIDLink") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property InformationType() As String
            Get
                Return "" & m__Row("InformationType")
            End Get
            Set(ByVal Value As String)
                ' Keeps only the first character, so setting "AB" stores "A".
                Me.m__Row("InformationType") = Left(Value, 1)
            End Set
        End Property

        Public Overridable Property ID() As String
            Get
                ' VB string concatenation turns DBNull into an empty string, so an unset ID reads
                ' as "" and not as DBNull.
                Return "" & m__Row("ID")
            End Get
            Set(ByVal Value As String)
                ' Truncates to 30 characters; a 35-character value keeps its first 30 and drops
                ' the rest without an error.
                Me.m__Row("ID") = Left(Value, 30)
            End Set
        End Property

        Public Overridable Property SortOrder() As Object
            Get
                ' Typed as Object so an unset sort order can read as Nothing instead of a number.
                Return NothingIfNull(m__Row("SortOrder"))
            End Get
            Set(ByVal Value As Object)
                ' The table and column names go to NumericOrEmpty along with the value.
                Me.m__Row("SortOrder") = NumericOrEmpty(Value, TABLE_NAME, "SortOrder")
            End Set
        End Property

        Public Overridable Property Value() As String
            Get
                Return "" & m__Row("Value")
            End Get
            Set(ByVal Value As String)
                ' Inside this setter Value is the parameter, not the property, so the assignment
                ' stores the argument and does not recurse. The text is stored at full length,
                ' unlike the other string properties.
                Me.m__Row("Value") = Value
            End Set
        End Property

    End Class

	'''* ********************************************* *
	''' <Summary>
	''' Represents one row of [tbEDIDiscountsAndCharges]
	''' </Summary>
	'''* ********************************************* *
	Public Class tbEDIDiscountsAndChargesDataRow
		Inherits TableRow
		''' <summary>List of simple columns excluding calculated columns.</summary>
		Public Const SmallColumns As String = "[GUIDDiscountsAndCharges], [GUIDLink], [InformationType], [LineNumber], [Code], [MethodOfHandling], [Value], [Percentage]"
		''' <summary>
		''' Same role as the other class's TABLE_NAME; the SQL strings below write
		''' [tbEDIDiscountsAndCharges] out separately.
		''' </summary>
		Private Const TABLE_NAME As String = "tbEDIDiscountsAndCharges"

		''' <Summary>Generates a completely empty datatable with all the columns needed to make a tbEDIDiscountsAndChargesDataRow, but without data or a Connection object.</Summary>
		Public Shared Function NewTable() As DataTable
			' Same pattern as the other NewTable. Only the key GUID and InformationType get
			' defaults, and here Value and Percentage are Decimal columns, not strings.
			Dim M__Table As New DataTable(TABLE_NAME)
			M__Table.Columns.Add("GUIDDiscountsAndCharges", GetType(Guid))
			M__Table.Columns("GUIDDiscountsAndCharges").DefaultValue = Guid.Empty
			M__Table.Columns.Add("GUIDLink", GetType(Guid))
			M__Table.Columns.Add("InformationType", GetType(String))
			M__Table.Columns("InformationType").DefaultValue = ""
			M__Table.Columns.Add("LineNumber", GetType(Integer))
			M__Table.Columns.Add("Code", GetType(String))
			M__Table.Columns.Add("MethodOfHandling", GetType(String))
			M__Table.Columns.Add("Value", GetType(Decimal))
			M__Table.Columns.Add("Percentage", GetType(Decimal))
			Return M__Table
		End Function

		''' <Summary>Generates an empty typed datatable with all the simple columns needed to make a tbEDIDiscountsAndChargesDataRow, but without calculated fields or a Connection object.</Summary>
		Public Shared Function NewTable(ByVal Session As Session) As DataTable
			' The 1 = 0 condition returns the database column layout with no rows.
			Return Session.Connections.ReturnDataTable("SELECT * FROM [tbEDIDiscountsAndCharges] WHERE 1 = 0", TABLE_NAME, False)
		End Function

		''' <summary>Creates a new tbEDIDiscountsAndChargesDataRow with a live Data.DataRow which already exists in an empty Data.DataTable.</summary>
		Public Sub New()
			Dim M__Table = tbEDIDiscountsAndChargesDataRow.NewTable
			' The row is added right after it is created, so it is in the Added state inside its
			' own table.
			Me.m__Row = M__Table.NewRow
			M__Table.Rows.Add(Me.m__Row)
		End Sub

		''' <summary>Creates a new tbEDIDiscountsAndChargesDataRow with a live Data.DataRow which already exists in the given Data.DataTable.</summary>
		Public Sub New(ByVal Table As DataTable)
			' The caller's table must hold every column the properties touch.
			Me.m__Row = Table.NewRow
			Table.Rows.Add(Me.m__Row)
		End Sub

		''' <summary>Creates a new tbEDIDiscountsAndChargesDataRow which points to the existing System.Data.DataRow provided.</summary>
		Public Sub New(ByVal Row As DataRow)
			' Wraps the given row without copying it.
			Me.m__Row = Row
		End Sub


		Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As Data.SqlClient.SqlCommand
			' The update is keyed on GUIDDiscountsAndCharges, read from the row's current value.
			Return SQLModifyGenerator.Generate(Me, TABLE_NAME, ("[GUIDDiscountsAndCharges]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(Me.m__Row, "GUIDDiscountsAndCharges"))), AcceptChanges)
		End Function

		Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, Optional ByVal AcceptChanges As Boolean = False) As Data.SqlClient.SqlCommand
			' Shared version for a DataRow that has no wrapper.
			Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, ("[GUIDDiscountsAndCharges]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "GUIDDiscountsAndCharges"))), AcceptChanges)
		End Function

		Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As System.Collections.ArrayList, Optional ByVal AcceptChanges As Boolean = False)
			Dim M__CurrentRow As DataRow

			For Each M__CurrentRow In Table.Rows
				Dim Statement = GenerateUpdateStatementForRow(M__CurrentRow, AcceptChanges)
				' Rows for which the generator returns Nothing add nothing to the list.
				If (Statement IsNot Nothing) Then
					Statements.Add(Statement)
				End If
			Next
		End Sub

		''' <summary>
		''' One wrapper per table row, sharing each DataRow; an empty table yields an empty
		''' collection.
		''' </summary>
		Public Shared Function CollectionFromTable(ByVal Table As DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbEDIDiscountsAndChargesDataRow)
			Dim CurrentRow As DataRow
			Dim ReturnValue As New System.Collections.ObjectModel.ObservableCollection(Of tbEDIDiscountsAndChargesDataRow)

			For Each CurrentRow In Table.Rows
				ReturnValue.Add(New tbEDIDiscountsAndChargesDataRow(CurrentRow))
			Next

			Return ReturnValue
		End Function

		Public Shared Function FromDataRow(ByVal Row As DataRow) As tbEDIDiscountsAndChargesDataRow
			' A lookup that finds nothing comes back as Nothing, not as an empty wrapper.
			If Row Is Nothing Then Return Nothing
			Return New tbEDIDiscountsAndChargesDataRow(Row)
		End Function

		''' <summary>Creates a new tbEDIDiscountsAndChargesDataRow with a live System.Data.DataRow which already exists in an empty Data.DataTable.</summary>
		Public Sub New(ByVal Connections As Connections, ByVal GUIDDiscountsAndCharges As String)
			' The key is set on a new row in a new in-memory table; nothing is read from the
			' database.
			Me.New()
			Me.GUIDDiscountsAndCharges = GUIDDiscountsAndCharges
		End Sub

		Public Shared Function OpenByGUIDDiscountsAndCharges(ByVal Connections As Connections, ByVal GUIDDiscountsAndCharges As String) As tbEDIDiscountsAndChargesDataRow
			' Selects all columns and wraps the single row found, or returns Nothing.
			Return FromDataRow(OpenDataRowByGUIDDiscountsAndCharges(Connections, "*", GUIDDiscountsAndCharges))
		End Function

		Public Shared Function OpenDataRowByGUIDDiscountsAndCharges(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDDiscountsAndCharges As String) As DataRow
			Return Connections.ReturnDataRow(GetOpenByGUIDDiscountsAndChargesQuery(Connections, Columns, GUIDDiscountsAndCharges), TABLE_NAME)
		End Function

		Public Shared Function OpenDataTableByGUIDDiscountsAndCharges(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDDiscountsAndCharges As String) As DataTable
			Return Connections.ReturnDataTable(GetOpenByGUIDDiscountsAndChargesQuery(Connections, Columns, GUIDDiscountsAndCharges), TABLE_NAME, False)
		End Function

		Public Shared Function GetOpenByGUIDDiscountsAndChargesQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDDiscountsAndCharges As String) As String
			' Columns is put into the SQL as given, then the key test from SQLIsEqualTo is
			' appended after [GUIDDiscountsAndCharges].
			Return "Select " & Columns & " From [tbEDIDiscountsAndCharges] Where [GUIDDiscountsAndCharges]" & SQLIsEqualTo(GUIDDiscountsAndCharges) & ""
		End Function

		Public Shared Function OpenDataTableByGUIDLink(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLink As String) As DataTable
			' Returns a table because many discount or charge rows can hang off one GUIDLink.
			Return Connections.ReturnDataTable(GetOpenByGUIDLinkQuery(Connections, Columns, GUIDLink), TABLE_NAME, False)
		End Function

		Public Shared Function GetOpenByGUIDLinkQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal GUIDLink As String) As String
			Return "Select " & Columns & " From [tbEDIDiscountsAndCharges] Where [GUIDLink]" & SQLIsEqualTo(GUIDLink) & ""
		End Function


        Public Overridable Property GUIDDiscountsAndCharges() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDDiscountsAndCharges"))
            End Get
            Set(ByVal Value As String)
                ' The text is converted by ToAdoDotNetGuid before being stored in the Guid column.
                Me.m__Row("GUIDDiscountsAndCharges") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property GUIDLink() As String
            Get
                Return "" & ToAdodbGuid(m__Row("GUIDLink"))
            End Get
            Set(ByVal Value As String)
                Me.m__Row("GUIDLink") = ToAdoDotNetGuid(Value)
            End Set
        End Property

        Public Overridable Property InformationType() As String
            Get
                Return "" & m__Row("InformationType")
            End Get
            Set(ByVal Value As String)

                ' Keeps one character; setting "CX" stores "C".
                Me.m__Row("InformationType") = Left(Value, 1)

            End Set
        End Property

        Public Overridable Property LineNumber() As Object
            Get
                ' Reads Nothing for an unset line number instead of DBNull.
                Return NothingIfNull(m__Row("LineNumber"))
            End Get
            Set(ByVal Value As Object)
                Me.m__Row("LineNumber") = NumericOrEmpty(Value, TABLE_NAME, "LineNumber")
            End Set
        End Property

        Public Overridable Property Code() As String
            Get
                Return "" & m__Row("Code")
            End Get
            Set(ByVal Value As String)

                ' Trims to four characters, so "ABCDE" is stored as "ABCD".
                Me.m__Row("Code") = Left(Value, 4)

            End Set
        End Property

        Public Overridable Property MethodOfHandling() As String
            Get
                Return "" & m__Row("MethodOfHandling")
            End Get
            Set(ByVal Value As String)
                ' Trims to two characters.
                Me.m__Row("MethodOfHandling") = Left(Value, 2)
            End Set
        End Property

        Public Overridable Property Value() As Object
            Get
                Return NothingIfNull(m__Row("Value"))
            End Get
            Set(ByVal Value As Object)
                ' Here Value is the setter's parameter, not the property, so the assignment goes
                ' through NumericOrEmpty into the Decimal column and does not recurse.
                Me.m__Row("Value") = NumericOrEmpty(Value, TABLE_NAME, "Value")
            End Set
        End Property

        Public Overridable Property Percentage() As Object
            Get
                Return NothingIfNull(m__Row("Percentage"))
            End Get
            Set(ByVal Value As Object)
                ' Goes through NumericOrEmpty like Value, with its own column name passed along.
                Me.m__Row("Percentage") = NumericOrEmpty(Value, TABLE_NAME, "Percentage")
            End Set
        End Property

    End Class


#End Region

End Namespace
#End Region
