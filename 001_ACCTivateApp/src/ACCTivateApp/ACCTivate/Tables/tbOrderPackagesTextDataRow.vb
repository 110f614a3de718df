' Wraps one row of the tbOrderPackagesText table, holding it in the inherited m__Row field. The
' key, PKIDOrderPackagesText, is an integer, and every other column except the Boolean
' InvalidOrderPackage is a length-capped string, including amounts, weight and date. A row can be
' created against an in-memory schema, a zero-row database query, an existing table or an existing
' DataRow, or loaded by key, OrderNumber or ShipmentDate. Property writes go directly into the
' DataRow. Saving turns rows into SqlCommand objects whose WHERE condition uses the
' PKIDOrderPackagesText value.
Imports SysCacheTools
Namespace ACCTivateApp.ACCTivate.Tables
Public Class tbOrderPackagesTextDataRow

    Inherits TableRow

    ''' <summary>
    ''' Lists all twenty columns that NewTable() adds, in the same order, ready to pass as the
    ''' Columns argument of the Open... methods.
    ''' </summary>
    Public Const SmallColumns As String = "[PKIDOrderPackagesText], [Carrier], [CarrierService], [CODAmount], [Comment], [DeclaredValue], [BillingOption], [Insured], [OrderNumber], [ShippingCharge], [TrackingNumber], [Voided], [Weight], [ShipmentDate], [AccountNumber], [InvalidOrderPackage], [HandlingCharge], [PackageID], [TemplateID], [WebPackageID]"

    Private Const TABLE_NAME As String = "tbOrderPackagesText"

    ''' <summary>
    ''' In this schema CODAmount, DeclaredValue, ShippingCharge, Weight and ShipmentDate are String
    ''' columns, so sorting or comparing them in the DataTable compares text: "10" sorts before "9".
    ''' </summary>
    Public Shared Function NewTable() As DataTable

        NewTable = New DataTable(TABLE_NAME)

        With NewTable.Columns

            .Add("PKIDOrderPackagesText", GetType(System.Int32))

            .Add("Carrier", GetType(System.String))

            .Add("CarrierService", GetType(System.String))

            .Add("CODAmount", GetType(System.String))

            .Add("Comment", GetType(System.String))

            .Add("DeclaredValue", GetType(System.String))

            .Add("BillingOption", GetType(System.String))

            .Add("Insured", GetType(System.String))

            .Add("OrderNumber", GetType(System.String))

            .Add("ShippingCharge", GetType(System.String))

            .Add("TrackingNumber", GetType(System.String))

            .Add("Voided", GetType(System.String))

            .Add("Weight", GetType(System.String))

            .Add("ShipmentDate", GetType(System.String))

            .Add("AccountNumber", GetType(System.String))

            .Add("InvalidOrderPackage", GetType(System.Boolean))

            ' New rows start with False rather than DBNull, so InvalidOrderPackage reads False for
            ' them.
            .Item("InvalidOrderPackage").DefaultValue = False

            .Add("HandlingCharge", GetType(System.String))

            .Add("PackageID", GetType(System.String))

            .Add("TemplateID", GetType(System.String))

            .Add("WebPackageID", GetType(System.String))

        End With

    End Function


    ''' <summary>
    ''' WHERE 1 = 0 returns no rows, so the table's columns come from the database rather than from
    ''' the list above.
    ''' </summary>
    Public Shared Function NewTable(Session As Session) As DataTable

        Return Session.Connections.ReturnDataTable("SELECT * FROM [tbOrderPackagesText] WHERE 1 = 0", TABLE_NAME, False)

    End Function


    ''' <summary>
    ''' Creates a private one-row table. Adding the row makes it part of that table, in the Added
    ''' state.
    ''' </summary>
    Public Sub New()

        Dim t As DataTable = NewTable()
        m__Row = t.NewRow
        t.Rows.Add(m__Row)

    End Sub

    ''' <summary>
    ''' Appends the new row to the given table. Building several wrappers this way fills one table
    ''' that GenerateUpdateStatementsForTable can then process.
    ''' </summary>
    Public Sub New(Table As DataTable)

        m__Row = Table.NewRow
        Table.Rows.Add(m__Row)

    End Sub

    ''' <summary>
    ''' Wraps the row as it is, with nothing copied, so reads and writes reach the caller's DataRow.
    ''' </summary>
    Public Sub New(Row As DataRow)

        m__Row = Row

    End Sub

    ''' <summary>
    ''' The PKIDOrderPackagesText value, fetched with GetDataRowValue, becomes the WHERE condition.
    ''' For a row made by New() whose key was never set, that column is still DBNull, because
    ''' NewTable() gives the key no default.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand

        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "[PKIDOrderPackagesText]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "PKIDOrderPackagesText")), AcceptChanges)

    End Function

    ''' <summary>
    ''' Shared form for a raw DataRow, which GenerateUpdateStatementsForTable calls so the rows need
    ''' no wrapper.
    ''' </summary>
    Public Shared Function GenerateUpdateStatementForRow(m__Row As DataRow, Optional AcceptChanges As Boolean = False) As System.Data.SqlClient.SqlCommand

        Return SQLModifyGenerator.Generate(m__Row, TABLE_NAME, "[PKIDOrderPackagesText]" & SQLIsEqualTo(SQLModifyGenerator.GetDataRowValue(m__Row, "PKIDOrderPackagesText")), AcceptChanges)

    End Function

    ''' <summary>
    ''' Adds one command for each row that yields one and keeps whatever Statements already holds. A
    ''' table of 3 rows in which one row yields Nothing adds 2 entries.
    ''' </summary>
    Public Shared Sub GenerateUpdateStatementsForTable(Table As DataTable, Statements As ArrayList, Optional AcceptChanges As Boolean = False)

        For Each Row As DataRow In Table.Rows
            Dim Statement As SqlClient.SqlCommand = GenerateUpdateStatementForRow(Row, AcceptChanges)
            If Not Statement Is Nothing Then Statements.Add(Statement)
        Next

    End Sub

    ''' <summary>
    ''' Builds one wrapper per row, in table order. The wrappers and Table share the same DataRow
    ''' objects.
    ''' </summary>
    Public Shared Function CollectionFromTable(Table As DataTable) As System.Collections.ObjectModel.ObservableCollection(Of tbOrderPackagesTextDataRow)

        Dim l As New ObjectModel.ObservableCollection(Of tbOrderPackagesTextDataRow)
        For Each Row As DataRow In Table.Rows
            l.Add(New tbOrderPackagesTextDataRow(Row))
        Next
        Return l

    End Function

    ''' <summary>
    ''' Maps Nothing to Nothing, so a caller of OpenByPKIDOrderPackagesText can test the result for
    ''' Nothing.
    ''' </summary>
    Public Shared Function FromDataRow(Row As DataRow) As tbOrderPackagesTextDataRow

        If Row Is Nothing Then

            Return Nothing

        Else

            Return New tbOrderPackagesTextDataRow(Row)

        End If

    End Function

    ''' <summary>
    ''' Makes a new in-memory row carrying the given key. Nothing is read from the database.
    ''' </summary>
    Public Sub New(Connections As Connections,
                             PKIDOrderPackagesText As Integer)

        Me.New()
        Me.PKIDOrderPackagesText = PKIDOrderPackagesText

    End Sub

    ''' <summary>
    ''' Selects all columns ("*") for the key and wraps the row through FromDataRow.
    ''' </summary>
    Public Shared Function OpenByPKIDOrderPackagesText(Connections As Connections,
                             PKIDOrderPackagesText As Integer) As tbOrderPackagesTextDataRow

        Return FromDataRow(OpenDataRowByPKIDOrderPackagesText(Connections, "*", PKIDOrderPackagesText))

    End Function

    Public Shared Function OpenDataRowByPKIDOrderPackagesText(Connections As Connections,
                                                           Columns As String,
                                                           PKIDOrderPackagesText As Integer) As DataRow

        Return Connections.ReturnDataRow(GetOpenByPKIDOrderPackagesTextQuery(Connections, Columns, PKIDOrderPackagesText), TABLE_NAME)

    End Function

    Public Shared Function OpenDataTableByPKIDOrderPackagesText(Connections As Connections,
                                                           Columns As String,
                                                           PKIDOrderPackagesText As Integer) As DataTable

        Return Connections.ReturnDataTable(GetOpenByPKIDOrderPackagesTextQuery(Connections, Columns, PKIDOrderPackagesText), TABLE_NAME, False)

    End Function

    ''' <summary>
    ''' For example, Columns "*" and key 42 give "Select * From [tbOrderPackagesText] Where
    ''' [PKIDOrderPackagesText]" followed by SQLIsEqualTo's output for 42.
    ''' </summary>
    Public Shared Function GetOpenByPKIDOrderPackagesTextQuery(Connections As Connections,
                                                           Columns As String,
                                                           PKIDOrderPackagesText As Integer) As String

        Return "Select " & Columns & " From [tbOrderPackagesText] Where [PKIDOrderPackagesText]" & SQLIsEqualTo(PKIDOrderPackagesText) & ""

    End Function
    ''' <summary>
    ''' Returns a table rather than a single row, since several package rows can share an
    ''' OrderNumber.
    ''' </summary>
    Public Shared Function OpenDataTableByOrderNumber(Connections As Connections, Columns As String, OrderNumber As String) As DataTable

        Return Connections.ReturnDataTable(GetOpenByOrderNumberQuery(Connections, Columns, OrderNumber), TABLE_NAME, False)

    End Function

    Public Shared Function GetOpenByOrderNumberQuery(Connections As Connections, Columns As String, OrderNumber As String) As String

        Return "Select " & Columns & " From [tbOrderPackagesText] Where [OrderNumber]" & SQLIsEqualTo(OrderNumber) & ""

    End Function

    ''' <summary>
    ''' The date arrives as a String and goes to SQLIsEqualTo unchanged; this method does no date
    ''' parsing or reformatting.
    ''' </summary>
    Public Shared Function OpenDataTableByShipmentDate(Connections As Connections, Columns As String, ShipmentDate As String) As DataTable

        Return Connections.ReturnDataTable(GetOpenByShipmentDateQuery(Connections, Columns, ShipmentDate), TABLE_NAME, False)

    End Function

    Public Shared Function GetOpenByShipmentDateQuery(Connections As Connections, Columns As String, ShipmentDate As String) As String

        Return "Select " & Columns & " From [tbOrderPackagesText] Where [ShipmentDate]" & SQLIsEqualTo(ShipmentDate) & ""

    End Function

    ''' <summary>
    ''' NothingIfNull's result is converted to Integer on return, so a result of Nothing reads as 0.
    ''' The setter stores the value without any limit.
    ''' </summary>
    Public Overridable Property PKIDOrderPackagesText As Integer
        Get
            Return NothingIfNull(m__Row.Item("PKIDOrderPackagesText"))
        End Get
        Set(value As Integer)
            m__Row.Item("PKIDOrderPackagesText") = value
        End Set
    End Property

    ''' <summary>
    ''' String columns are cut to 50 characters on write, except TemplateID (15) and WebPackageID
    ''' (40). Reads concatenate with "" so the getter returns a String.
    ''' </summary>
    Public Overridable Property Carrier As String
        Get
            Return "" & m__Row.Item("Carrier")
        End Get
        Set(value As String)
            m__Row.Item("Carrier") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property CarrierService As String
        Get
            Return "" & m__Row.Item("CarrierService")
        End Get
        Set(value As String)
            m__Row.Item("CarrierService") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property CODAmount As String
        Get
            Return "" & m__Row.Item("CODAmount")
        End Get
        Set(value As String)
            m__Row.Item("CODAmount") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property Comment As String
        Get
            Return "" & m__Row.Item("Comment")
        End Get
        Set(value As String)
            m__Row.Item("Comment") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property DeclaredValue As String
        Get
            Return "" & m__Row.Item("DeclaredValue")
        End Get
        Set(value As String)
            m__Row.Item("DeclaredValue") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property BillingOption As String
        Get
            Return "" & m__Row.Item("BillingOption")
        End Get
        Set(value As String)
            m__Row.Item("BillingOption") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property Insured As String
        Get
            Return "" & m__Row.Item("Insured")
        End Get
        Set(value As String)
            m__Row.Item("Insured") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property OrderNumber As String
        Get
            Return "" & m__Row.Item("OrderNumber")
        End Get
        Set(value As String)
            m__Row.Item("OrderNumber") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property ShippingCharge As String
        Get
            Return "" & m__Row.Item("ShippingCharge")
        End Get
        Set(value As String)
            m__Row.Item("ShippingCharge") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property TrackingNumber As String
        Get
            Return "" & m__Row.Item("TrackingNumber")
        End Get
        Set(value As String)
            m__Row.Item("TrackingNumber") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property Voided As String
        Get
            Return "" & m__Row.Item("Voided")
        End Get
        Set(value As String)
            m__Row.Item("Voided") = Left(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' Weight is text in this table, unlike the Decimal Weight column handled through
    ''' NumericOrEmpty in tbOrderDetailLotDataRow.
    ''' </summary>
    Public Overridable Property Weight As String
        Get
            Return "" & m__Row.Item("Weight")
        End Get
        Set(value As String)
            m__Row.Item("Weight") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property ShipmentDate As String
        Get
            Return "" & m__Row.Item("ShipmentDate")
        End Get
        Set(value As String)
            m__Row.Item("ShipmentDate") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property AccountNumber As String
        Get
            Return "" & m__Row.Item("AccountNumber")
        End Get
        Set(value As String)
            m__Row.Item("AccountNumber") = Left(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' A result of Nothing from NothingIfNull becomes False when returned as a Boolean.
    ''' </summary>
    Public Overridable Property InvalidOrderPackage As Boolean
        Get
            Return NothingIfNull(m__Row.Item("InvalidOrderPackage"))
        End Get
        Set(value As Boolean)
            m__Row.Item("InvalidOrderPackage") = value
        End Set
    End Property

    Public Overridable Property HandlingCharge As String
        Get
            Return "" & m__Row.Item("HandlingCharge")
        End Get
        Set(value As String)
            m__Row.Item("HandlingCharge") = Left(value, 50)
        End Set
    End Property

    Public Overridable Property PackageID As String
        Get
            Return "" & m__Row.Item("PackageID")
        End Get
        Set(value As String)
            m__Row.Item("PackageID") = Left(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' The cap is 15 here, so a 20-character template ID keeps only its first 15 characters.
    ''' </summary>
    Public Overridable Property TemplateID As String
        Get
            Return "" & m__Row.Item("TemplateID")
        End Get
        Set(value As String)
            m__Row.Item("TemplateID") = Left(value, 15)
        End Set
    End Property

    ''' <summary>
    ''' Capped at 40 characters, so a 45-character value loses its last 5.
    ''' </summary>
    Public Overridable Property WebPackageID As String
        Get
            Return "" & m__Row.Item("WebPackageID")
        End Get
        Set(value As String)
            m__Row.Item("WebPackageID") = Left(value, 40)
        End Set
    End Property

End Class
End Namespace
