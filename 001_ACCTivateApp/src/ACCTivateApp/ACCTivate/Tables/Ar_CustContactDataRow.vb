' Wraps one Ar_CustContact DataRow in typed properties so customer contact records can be built,
' loaded and edited in memory. NewTable gives an empty table, either from a fixed column list or
' from the database's own layout. The constructors then add a fresh row to such a table or wrap an
' existing row, and CollectionFromTable and FromDataRow wrap rows that are already loaded. Every
' property reads and writes straight through the held row, so edits land in the owning DataTable.
' String setters cut text to a fixed length, and the other setters hand the value to conversion
' helpers together with the table and column name.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports ACCTivateApp
Imports ACCTivateApp.AppData
Imports ACCTivateApp.AppData.Filtering
Imports ACCTivateApp.Ar
Imports ACCTivateApp.Reporting

Namespace ACCTivateApp.ACCTivate.Tables
Public Class Ar_CustContactDataRow
    Inherits TableRow

    ''' <summary>
    ''' Used as the DataTable name and passed to every conversion helper and to the SQL generator,
    ''' so it must match the database table.
    ''' </summary>
    Private Const TABLE_NAME As String = "Ar_CustContact"
    ''' <summary>
    ''' The same 23 columns, in the same order as NewTable. Brackets let reserved words such as
    ''' Default be used as SQL identifiers.
    ''' </summary>
    Public Const SmallColumns = "[CustomerId], [ContactId], [Name], [Title], [PhoneType], [Phone], " +
        "[PhoneDesc], [Phone2Type], [Phone2], [Phone2Desc], [Phone3Type], [Phone3], " +
        "[Phone3Desc], [Phone4Type], [Phone4], [Phone4Desc], [Status], [CreatedBy], " +
        "[CreatedDate], [UpdatedBy], [UpdatedDate], [Default], [UnUsed]"

    ''' <summary>
    ''' Builds the schema without touching the database. The column types here are what the setters
    ''' write into: Integer for phone types, Boolean for Status and Default, Date for the two dates.
    ''' A new row starts with DBNull in every column.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim Table As DataTable
        Table = New DataTable(TABLE_NAME)
        Table.Columns.Add("CustomerId", GetType(String))
        Table.Columns.Add("ContactId", GetType(String))
        Table.Columns.Add("Name", GetType(String))
        Table.Columns.Add("Title", GetType(String))
        Table.Columns.Add("PhoneType", GetType(Integer))
        Table.Columns.Add("Phone", GetType(String))
        Table.Columns.Add("PhoneDesc", GetType(String))
        Table.Columns.Add("Phone2Type", GetType(Integer))
        Table.Columns.Add("Phone2", GetType(String))
        Table.Columns.Add("Phone2Desc", GetType(String))
        Table.Columns.Add("Phone3Type", GetType(Integer))
        Table.Columns.Add("Phone3", GetType(String))
        Table.Columns.Add("Phone3Desc", GetType(String))
        Table.Columns.Add("Phone4Type", GetType(Integer))
        Table.Columns.Add("Phone4", GetType(String))
        Table.Columns.Add("Phone4Desc", GetType(String))
        Table.Columns.Add("Status", GetType(Boolean))
        Table.Columns.Add("CreatedBy", GetType(String))
        Table.Columns.Add("CreatedDate", GetType(Date))
        Table.Columns.Add("UpdatedBy", GetType(String))
        Table.Columns.Add("UpdatedDate", GetType(Date))
        Table.Columns.Add("Default", GetType(Boolean))
        Table.Columns.Add("UnUsed", GetType(String))
        Return Table
    End Function

    ''' <summary>
    ''' WHERE 1 = 0 matches no row, so only the column layout comes back, taken from the live table
    ''' rather than the fixed list above.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable(
            "SELECT * FROM [Ar_CustContact] WHERE 1 = 0", TABLE_NAME, False)
    End Function

    ''' <summary>
    ''' Creates a private one-row table and adds the row at once, so the wrapper always holds an
    ''' attached row.
    ''' </summary>
    Public Sub New()
        Dim Table As DataTable
        Table = NewTable()
        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' The table must carry columns with these names, or property access on the row throws.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' No row is added here. The wrapper and the table share this DataRow, so property writes
    ''' change the caller's table.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub

    ''' <summary>
    ''' Hands this wrapper, the table name, the condition "1=0" and True to SQLModifyGenerator. The
    ''' AcceptChanges argument is not passed on.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "1=0", True)
    End Function

    ''' <summary>
    ''' Produces one wrapper per row in table order; an empty table gives an empty collection.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObservableCollection(Of Ar_CustContactDataRow)
        Dim Result As ObservableCollection(Of Ar_CustContactDataRow)
        Dim Row As DataRow

        Result = New ObservableCollection(Of Ar_CustContactDataRow)
        For Each Row In Table.Rows
            Result.Add(New Ar_CustContactDataRow(Row))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' A Nothing row yields Nothing, so a failed row lookup can be passed in directly.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As Ar_CustContactDataRow
        If Row Is Nothing Then
            Return Nothing
        Else
            Return New Ar_CustContactDataRow(Row)
        End If
    End Function

    Public Overridable Property CustomerId As String
        Get
            ' Concatenating with "" turns a DBNull column into an empty string, so string getters
            ' never return DBNull.
            Return "" & m__Row.Item("CustomerId")
        End Get
        Set(value As String)
            ' Left keeps the first 15 characters: an 18-character id is stored as its first 15,
            ' and the rest is lost without an error.
            m__Row.Item("CustomerId") = Left(value, 15)
        End Set
    End Property

    Public Overridable Property ContactId As String
        Get
            Return "" & m__Row.Item("ContactId")
        End Get
        Set(value As String)
            ' Only 6 characters are kept, so two ids that share their first 6 characters become
            ' equal.
            m__Row.Item("ContactId") = Left(value, 6)
        End Set
    End Property

    Public Overridable Property Name As String
        Get
            Return "" & m__Row.Item("Name")
        End Get
        Set(value As String)
            m__Row.Item("Name") = Left(value, 20)
        End Set
    End Property

    Public Overridable Property Title As String
        Get
            Return "" & m__Row.Item("Title")
        End Get
        Set(value As String)
            m__Row.Item("Title") = Left(value, 20)
        End Set
    End Property

    ''' <summary>
    ''' Typed Object rather than Integer so a missing value can be read and written. The setter
    ''' passes the value, table and column name to NumericOrEmpty before storing it in the Integer
    ''' column.
    ''' </summary>
    Public Overridable Property PhoneType As Object
        Get
            Return NothingIfNull(m__Row.Item("PhoneType"))
        End Get
        Set(value As Object)
            m__Row.Item("PhoneType") = NumericOrEmpty(value, TABLE_NAME, "PhoneType")
        End Set
    End Property

    Public Overridable Property Phone As String
        Get
            Return "" & m__Row.Item("Phone")
        End Get
        Set(value As String)
            ' A 34-character number keeps its first 30 characters; Phone2 to Phone4 use the same
            ' limit.
            m__Row.Item("Phone") = Left(value, 30)
        End Set
    End Property

    Public Overridable Property PhoneDesc As String
        Get
            Return "" & m__Row.Item("PhoneDesc")
        End Get
        Set(value As String)
            ' Each phone description, like this one, is held to 20 characters.
            m__Row.Item("PhoneDesc") = Left(value, 20)
        End Set
    End Property

    Public Overridable Property Phone2Type As Object
        Get
            Return NothingIfNull(m__Row.Item("Phone2Type"))
        End Get
        Set(value As Object)
            m__Row.Item("Phone2Type") = NumericOrEmpty(value, TABLE_NAME, "Phone2Type")
        End Set
    End Property

    Public Overridable Property Phone2 As String
        Get
            Return "" & m__Row.Item("Phone2")
        End Get
        Set(value As String)
            m__Row.Item("Phone2") = Left(value, 30)
        End Set
    End Property

    Public Overridable Property Phone2Desc As String
        Get
            Return "" & m__Row.Item("Phone2Desc")
        End Get
        Set(value As String)
            m__Row.Item("Phone2Desc") = Left(value, 20)
        End Set
    End Property

    Public Overridable Property Phone3Type As Object
        Get
            Return NothingIfNull(m__Row.Item("Phone3Type"))
        End Get
        Set(value As Object)
            m__Row.Item("Phone3Type") = NumericOrEmpty(value, TABLE_NAME, "Phone3Type")
        End Set
    End Property

    Public Overridable Property Phone3 As String
        Get
            Return "" & m__Row.Item("Phone3")
        End Get
        Set(value As String)
            m__Row.Item("Phone3") = Left(value, 30)
        End Set
    End Property

    Public Overridable Property Phone3Desc As String
        Get
            Return "" & m__Row.Item("Phone3Desc")
        End Get
        Set(value As String)
            m__Row.Item("Phone3Desc") = Left(value, 20)
        End Set
    End Property

    Public Overridable Property Phone4Type As Object
        Get
            Return NothingIfNull(m__Row.Item("Phone4Type"))
        End Get
        Set(value As Object)
            m__Row.Item("Phone4Type") = NumericOrEmpty(value, TABLE_NAME, "Phone4Type")
        End Set
    End Property

    Public Overridable Property Phone4 As String
        Get
            Return "" & m__Row.Item("Phone4")
        End Get
        Set(value As String)
            m__Row.Item("Phone4") = Left(value, 30)
        End Set
    End Property

    Public Overridable Property Phone4Desc As String
        Get
            Return "" & m__Row.Item("Phone4Desc")
        End Get
        Set(value As String)
            m__Row.Item("Phone4Desc") = Left(value, 20)
        End Set
    End Property

    ''' <summary>
    ''' Status goes through BooleanOrEmpty with its table and column name before landing in the
    ''' Boolean column built by NewTable.
    ''' </summary>
    Public Overridable Property Status As Object
        Get
            Return NothingIfNull(m__Row.Item("Status"))
        End Get
        Set(value As Object)
            m__Row.Item("Status") = BooleanOrEmpty(value, TABLE_NAME, "Status")
        End Set
    End Property

    Public Overridable Property CreatedBy As String
        Get
            Return "" & m__Row.Item("CreatedBy")
        End Get
        Set(value As String)
            ' Only 3 characters fit, so "ADMIN" is stored as "ADM"; UpdatedBy has the same limit.
            m__Row.Item("CreatedBy") = Left(value, 3)
        End Set
    End Property

    Public Overridable Property CreatedDate As Object
        Get
            Return NothingIfNull(m__Row.Item("CreatedDate"))
        End Get
        Set(value As Object)
            ' Dates pass through DateOrEmpty before being written to the Date column; UpdatedDate
            ' follows the same path.
            m__Row.Item("CreatedDate") = DateOrEmpty(value, TABLE_NAME, "CreatedDate")
        End Set
    End Property

    Public Overridable Property UpdatedBy As String
        Get
            Return "" & m__Row.Item("UpdatedBy")
        End Get
        Set(value As String)
            m__Row.Item("UpdatedBy") = Left(value, 3)
        End Set
    End Property

    Public Overridable Property UpdatedDate As Object
        Get
            Return NothingIfNull(m__Row.Item("UpdatedDate"))
        End Get
        Set(value As Object)
            m__Row.Item("UpdatedDate") = DateOrEmpty(value, TABLE_NAME, "UpdatedDate")
        End Set
    End Property

    ''' <summary>
    ''' Brackets are needed because Default is a Visual Basic keyword. The value is stored through
    ''' BooleanOrEmpty like Status.
    ''' </summary>
    Public Overridable Property [Default] As Object
        Get
            Return NothingIfNull(m__Row.Item("Default"))
        End Get
        Set(value As Object)
            m__Row.Item("Default") = BooleanOrEmpty(value, TABLE_NAME, "Default")
        End Set
    End Property

    Public Overridable Property UnUsed As String
        Get
            Return "" & m__Row.Item("UnUsed")
        End Get
        Set(value As String)
            ' Longest string limit in the row: text past 100 characters is dropped.
            m__Row.Item("UnUsed") = Left(value, 100)
        End Set
    End Property


End Class
End Namespace
