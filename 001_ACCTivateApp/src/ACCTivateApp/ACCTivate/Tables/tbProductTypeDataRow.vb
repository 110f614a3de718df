Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel

' This class is generated.  To add a method to this class create a partial class with same name and namespace.
' Then add the methods you want in the partial class. They WILL survive being regenerated.

Namespace ACCTivateApp.ACCTivate.Tables

    ''' <summary>
    ''' Represents a Type of Product
    ''' </summary>
    ''' <remarks>Generated from table tbProductType Definition</remarks>
    Public Class tbProductTypeDataRow : Inherits TableRow

        ' Used as the SELECT clause by us and other modules that need to query this table
        Public Const SmallColumns As String = "" & _
                  "[ProductType], " & _
                  "[Description], " & _
                  "[Active]"

        ''' <summary>
        ''' This name is also written literally inside the SELECT strings below, so renaming the
        ''' table means changing both.
        ''' </summary>
        Private Const TABLE_NAME As String = "tbProductType"

        ' Returns a table of the structure matching this table. Used when building tables of this
        ' type that are intended not to represent the records in the table of this type.
        Public Shared Function NewTable() As DataTable
            Dim T As New DataTable(TABLE_NAME)

            ' ProductType is this table's key. Its default of "" means a new row holds an empty
            ' string rather than DBNull until the key is set. Active starts False and Description
            ' starts as DBNull.
            T.Columns.Add("ProductType", GetType(String))
            T.Columns("ProductType").DefaultValue = ""
            T.Columns.Add("Description", GetType(String))
            T.Columns.Add("Active", GetType(Boolean))
            T.Columns("Active").DefaultValue = False

            Return T
        End Function

        Public Shared Function NewTable(ByVal Session As Session) As DataTable
            ' WHERE 1 = 0 matches no rows, so only the database's column structure is returned.
            Return Session.Connections.ReturnDataTable("SELECT * FROM [tbProductType] WHERE 1 = 0", TABLE_NAME, False)
        End Function

        ' Creates a new row with a new RowID. The row is attached to a table of the structure
        ' of this table. The row is appended to the tabele.
        Public Sub New()
            Dim T As DataTable = NewTable()
            m__Row = T.NewRow
            ' Adding the row to its table gives it RowState Added instead of leaving it Detached.
            T.Rows.Add(m__Row)
        End Sub

        ' Creates a new row from the given table. The row is appended to that table.
        Public Sub New(ByVal Table As DataTable)
            m__Row = Table.NewRow
            Table.Rows.Add(m__Row)
        End Sub

        ' Represents an existing row.
        Public Sub New(ByVal Row As DataRow)
            m__Row = Row
        End Sub

        Public Overrides Function GenerateUpdateStatement(ByVal Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            ' The ProductType value read from the row decides which record the command targets.
            Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[ProductType]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "ProductType")), AcceptChanges)
        End Function

        Public Shared Function GenerateUpdateStatementForRow(ByVal m__Row As DataRow, ByVal Optional AcceptChanges As Boolean = False) As SqlClient.SqlCommand
            Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[ProductType]" & TableRow.SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "ProductType")), AcceptChanges)
        End Function

        Public Shared Sub GenerateUpdateStatementsForTable(ByVal Table As DataTable, ByVal Statements As ArrayList, ByVal Optional AcceptChanges As Boolean = False)
            Dim R As DataRow
            For Each R In Table.Rows
                Dim SQL As SqlClient.SqlCommand = GenerateUpdateStatementForRow(R, AcceptChanges)
                ' Rows for which no command is returned add nothing. Statements is appended to and
                ' never cleared here.
                If SQL IsNot Nothing Then Statements.Add(SQL)
            Next
        End Sub

        Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of tbProductTypeDataRow)
            Dim C As New ObservableCollection(Of tbProductTypeDataRow)
            Dim R As DataRow
            For Each R In Table.Rows
                C.Add(New tbProductTypeDataRow(R))
            Next
            Return C
        End Function

        Public Shared Function FromDataRow(ByVal Row As DataRow) As tbProductTypeDataRow
            ' Nothing in gives Nothing out, so callers must test the result before use.
            If Row Is Nothing Then
                Return Nothing
            Else
                Return New tbProductTypeDataRow(Row)
            End If
        End Function

        ' Represents a new row
        Public Sub New(ByVal Connections As Connections, ByVal ProductType As String)
            Me.New()
            Me.ProductType = ProductType
        End Sub

        ' This method opens a specific record from the database and returns an instance
        Public Shared Function OpenByProductType(ByVal Connections As Connections, ByVal ProductType As String) As tbProductTypeDataRow
            ' Selecting all columns lets every property find its column. A narrower Columns list
            ' makes the missing properties throw.
            Return FromDataRow(OpenDataRowByProductType(Connections, "*", ProductType))
        End Function

        ' This method opens a specific record from the database and returns a datarow
        Public Shared Function OpenDataRowByProductType(ByVal Connections As Connections, ByVal Columns As String, ByVal ProductType As String) As DataRow
            Return Connections.ReturnDataRow(GetOpenByProductTypeQuery(Connections, Columns, ProductType), TABLE_NAME)
        End Function

        ' This method opens a specific record from the database and returns a table
        Public Shared Function OpenDataTableByProductType(ByVal Connections As Connections, ByVal Columns As String, ByVal ProductType As String) As DataTable
            Return Connections.ReturnDataTable(GetOpenByProductTypeQuery(Connections, Columns, ProductType), TABLE_NAME, False)
        End Function

        ' Returns a SQL statement string to fetch a specific record
        Public Shared Function GetOpenByProductTypeQuery(ByVal Connections As Connections, ByVal Columns As String, ByVal ProductType As String) As String
            Return "Select " & Columns & " From [tbProductType] Where [ProductType]" & TableRow.SQLIsEqualTo(ProductType) & ""
        End Function

        Public Overridable Property ProductType() As String
            Get
                ' Concatenating with "" returns an empty string for a DBNull column.
                Return "" & m__Row("ProductType")
            End Get
            Set(ByVal Value As String)
                ' Only the first 8 characters are kept, so "HARDWARE1" and "HARDWARE2" both become
                ' the key "HARDWARE" and refer to the same record.
                m__Row("ProductType") = Left(Value, 8)
            End Set
        End Property

        Public Overridable Property Description() As String
            Get
                Return "" & m__Row("Description")
            End Get
            Set(ByVal Value As String)
                m__Row("Description") = Left(Value, 50)
            End Set
        End Property

        Public Overridable Property Active() As Boolean
            Get
                ' A Nothing result from NothingIfNull converts to False here.
                Return NothingIfNull(m__Row("Active"))
            End Get
            Set(ByVal Value As Boolean)
                m__Row("Active") = Value
            End Set
        End Property

    End Class

End Namespace
