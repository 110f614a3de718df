' Typed wrapper over one DataRow of the Ar_CustShip table, exposing each of its 32 columns as a
' property. A row comes from a new standalone table, a new row added to a given table, or an
' existing row. That row is held in m__Row, and every property reads and writes it directly.
' String getters turn a null cell into an empty string, and string setters cut values to the
' column width in the ordinal header. Numeric, yes/no and date columns go through shared helpers
' that get the table and column name. NewTable gives the schema offline or from the database, and
' CollectionFromTable and FromDataRow wrap rows in bulk or singly.
Namespace ACCTivateApp.ACCTivate.Tables
Public Class Ar_CustShipDataRow : Inherits TableRow

    '    Ordinal Datatype Name                 Table  Ok Notes
    '====================================================================
    '0   =VARCHAR   LocationID                 ar50    LocationID  
    '1   =VARCHAR   CustId,                    ar50    CustId  
    '2   =VARCHAR   LocationName,              ar50    Name  
    '3   =VARCHAR   Address1,                  ar50    Address1,  
    '4   =VARCHAR   Address2,                  ar50    Address2,  
    '5   =VARCHAR   City,                      ar50    (null) opt City  
    '6   =VARCHAR   State,                     ar50    (null) opt State  
    '7   =VARCHAR   Zip,                       ar50    (null) opt Zip  
    '8   =VARCHAR   Country,                   ar50    (null) opt Country  
    '9   =VARCHAR   Attn,                      ar50    Attn  
    '10  =VARCHAR   TaxCatId,                  ar50    TaxCatId  
    '11  =NUMERIC   PhoneType,                 ar50    PhoneType  
    '12  =VARCHAR   Phone,                     ar50    Phone  
    '13  =VARCHAR   PhoneDescription,          ar50    PhoneDesc  
    '14  =NUMERIC   Phone2Type,                ar50    Phone2Type  
    '15  =VARCHAR   Phone2,                    ar50    Phone2  
    '16  =VARCHAR   Phone2Desc,                ar50    Phone2Desc  
    '17  =NUMERIC   Phone3Type,                ar50    Phone3Type  
    '18  =VARCHAR   Phone3,                    ar50    Phone3  
    '19  =VARCHAR   Phone3Desc,                ar50    Phone3Desc  
    '20  =NUMERIC   Phone4Type,                ar50    Phone4Type  
    '21  =VARCHAR   Phone4,                    ar50    Phone4  
    '22  =VARCHAR   Phone4Desc,                ar50    Phone4Desc  
    '23  =YESNO     Status,                    ar50    Status  
    '24  =YESNO     Default,                   ar50    Default  
    '25  =VARCHAR   HouseId,                   ar50    HouseId  
    '26  =YESNO     DfltBill,                  ar50    DfltBill  
    '27  =VARCHAR   Unused,                    ar50    place holder for Unused  
    '28  =VARCHAR   CreatedBy,                 ar50    CreatedBy  
    '29  =DATETIME  CreatedDate,               ar50    CreatedDate  
    '30  =VARCHAR   UpdatedBy,                 ar50    UpdatedBy  
    '31  =DATETIME  UpdatedDate                ar50    UpdatedDate  

    Public Const SmallColumns As String = "[LocationID], [CustId], [LocationName], [Address1], [Address2], [City], [State], [Zip], [Country], [Attn], [TaxCatId], [PhoneType], [Phone], [PhoneDescription], [Phone2Type], [Phone2], [Phone2Desc], [Phone3Type], [Phone3], [Phone3Desc], [Phone4Type], [Phone4], [Phone4Desc], [Status], [Default], [HouseId], [DfltBill], [Unused], [CreatedBy], [CreatedDate], [UpdatedBy], [UpdatedDate]"

    ''' <summary>
    ''' Used both as the DataTable name and as the table name passed to the SQL generator and the
    ''' value helpers, so it must match the database table.
    ''' </summary>
    Private Const TABLE_NAME As String = "Ar_CustShip"

    ''' <summary>
    ''' Builds the schema in code, with no database round trip. Columns are added in the same
    ''' ordinal order as the header and SmallColumns, so positional access lines up. NUMERIC maps to
    ''' Integer, YESNO to Boolean and DATETIME to DateTime. The table starts with zero rows.
    ''' </summary>
    Public Shared Function NewTable() As DataTable
        Dim Table As New DataTable(TABLE_NAME)
        Table.Columns.Add("LocationID", GetType(String))
        Table.Columns.Add("CustId", GetType(String))
        Table.Columns.Add("LocationName", GetType(String))
        Table.Columns.Add("Address1", GetType(String))
        Table.Columns.Add("Address2", GetType(String))
        Table.Columns.Add("City", GetType(String))
        Table.Columns.Add("State", GetType(String))
        Table.Columns.Add("Zip", GetType(String))
        Table.Columns.Add("Country", GetType(String))
        Table.Columns.Add("Attn", GetType(String))
        Table.Columns.Add("TaxCatId", GetType(String))
        Table.Columns.Add("PhoneType", GetType(Integer))
        Table.Columns.Add("Phone", GetType(String))
        Table.Columns.Add("PhoneDescription", GetType(String))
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
        Table.Columns.Add("Default", GetType(Boolean))
        Table.Columns.Add("HouseId", GetType(String))
        Table.Columns.Add("DfltBill", GetType(Boolean))
        Table.Columns.Add("Unused", GetType(String))
        Table.Columns.Add("CreatedBy", GetType(String))
        Table.Columns.Add("CreatedDate", GetType(DateTime))
        Table.Columns.Add("UpdatedBy", GetType(String))
        Table.Columns.Add("UpdatedDate", GetType(DateTime))
        Return Table
    End Function

    ''' <summary>
    ''' Gets the schema from the database instead: the WHERE 1 = 0 filter matches no row, so the
    ''' result has the live column names and types but is empty.
    ''' </summary>
    Public Shared Function NewTable(ByVal Session As Session) As DataTable
        Return Session.Connections.ReturnDataTable("SELECT * FROM [Ar_CustShip] WHERE 1 = 0", TABLE_NAME, False)
    End Function


    ''' <summary>
    ''' Creates its own one-off table and attaches the new row at once. The row therefore belongs to
    ''' a table and is in the Added state before any property is set.
    ''' </summary>
    Public Sub New()
        Dim Table As DataTable = NewTable()
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub


    ''' <summary>
    ''' Adds the new row to the caller's table right away, so creating several wrappers over one
    ''' table adds one row each; the table should have the Ar_CustShip columns, or the setters will
    ''' fail on missing names.
    ''' </summary>
    Public Sub New(ByVal Table As DataTable)
        m__Row = Table.NewRow()
        Table.Rows.Add(m__Row)
    End Sub

    ''' <summary>
    ''' Wraps an existing row without adding it anywhere, so property sets change that row and are
    ''' seen by its table and by any other wrapper over it.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m__Row = Row
    End Sub

    ''' <summary>
    ''' Builds the command through SQLModifyGenerator from this row and TABLE_NAME, passing the
    ''' condition text "1=0" and True as given.
    ''' </summary>
    Public Overrides Function GenerateUpdateStatement(Optional ByVal AcceptChanges As Boolean = False) As SqlClient.SqlCommand
        Return SQLModifyGenerator.Generate(Me, TABLE_NAME, "1=0", True)
    End Function

    ''' <summary>
    ''' Makes one wrapper per row in table order, each sharing its row with the table; an empty
    ''' table gives an empty collection rather than Nothing.
    ''' </summary>
    Public Shared Function CollectionFromTable(ByVal Table As DataTable) As ObjectModel.ObservableCollection(Of Ar_CustShipDataRow)
        Dim Collection As New ObjectModel.ObservableCollection(Of Ar_CustShipDataRow)
        Dim Row As DataRow
        For Each Row In Table.Rows
            Collection.Add(New Ar_CustShipDataRow(Row))
        Next Row
        Return Collection
    End Function

    ''' <summary>
    ''' A null-tolerant entry point: a missing row gives Nothing instead of a wrapper whose first
    ''' property access would fail.
    ''' </summary>
    Public Shared Function FromDataRow(ByVal Row As DataRow) As Ar_CustShipDataRow
        If Row Is Nothing Then Return Nothing

        Return New Ar_CustShipDataRow(Row)
    End Function

    '0   =VARCHAR   LocationID                  6    LocationID  
    Public Overridable Property LocationID As String
        Get
            ' Concatenating with an empty string turns a DBNull cell into "", so callers never see
            ' DBNull from the string properties.
            Return "" & m__Row("LocationID")
        End Get
        Set(value As String)
            ' Left cuts silently to the 6-character width: setting "ABCDEFGH" stores "ABCDEF", and
            ' Nothing becomes "" rather than a null cell.
            m__Row("LocationID") = Left(value, 6)
        End Set
    End Property
    '1   =VARCHAR   CustId,                    15    CustId  
    Public Overridable Property CustId As String
        Get
            Return "" & m__Row("CustId")
        End Get
        Set(value As String)
            ' Width 15, so a 20-character customer id keeps only its first 15 characters, which
            ' can make two different inputs store the same value.
            m__Row("CustId") = Left(value, 15)
        End Set
    End Property
    '2   =VARCHAR   LocationName,              30    Name  
    Public Overridable Property LocationName As String
        Get
            Return "" & m__Row("LocationName")
        End Get
        Set(value As String)
            ' Width 30, so a longer location name is cut off silently rather than raising an
            ' error.
            m__Row("LocationName") = Left(value, 30)
        End Set
    End Property
    '3   =VARCHAR   Address1,                  30    Address1,  
    Public Overridable Property Address1 As String
        Get
            Return "" & m__Row("Address1")
        End Get
        Set(value As String)
            m__Row("Address1") = Left(value, 30)
        End Set
    End Property
    '4   =VARCHAR   Address2,                  30    Address2,  
    Public Overridable Property Address2 As String
        Get
            Return "" & m__Row("Address2")
        End Get
        Set(value As String)
            m__Row("Address2") = Left(value, 30)
        End Set
    End Property
    '5   =VARCHAR   City,                      25    (null) opt City  
    Public Overridable Property City As String
        Get
            Return "" & m__Row("City")
        End Get
        Set(value As String)
            ' City is 25 wide even though it shares the address block with 30-wide lines, so a
            ' city of 28 characters loses its last 3.
            m__Row("City") = Left(value, 25)
        End Set
    End Property
    '6   =VARCHAR   State,                     25    (null) opt State  
    Public Overridable Property State As String
        Get
            Return "" & m__Row("State")
        End Get
        Set(value As String)
            m__Row("State") = Left(value, 25)
        End Set
    End Property
    '7   =VARCHAR   Zip,                       11    (null) opt Zip  
    Public Overridable Property Zip As String
        Get
            Return "" & m__Row("Zip")
        End Get
        Set(value As String)
            ' Width 11: a 10-character input is kept whole, while "12345-67890X" (12 characters)
            ' is cut to "12345-67890".
            m__Row("Zip") = Left(value, 11)
        End Set
    End Property
    '8   =VARCHAR   Country,                   30    (null) opt Country  
    Public Overridable Property Country As String
        Get
            Return "" & m__Row("Country")
        End Get
        Set(value As String)
            m__Row("Country") = Left(value, 30)
        End Set
    End Property
    '9   =VARCHAR   Attn,                      20    Attn  
    Public Overridable Property Attn As String
        Get
            Return "" & m__Row("Attn")
        End Get
        Set(value As String)
            ' Attn is only 20 wide, so longer attention names are shortened on write.
            m__Row("Attn") = Left(value, 20)
        End Set
    End Property
    '10  =VARCHAR   TaxCatId,                   6    TaxCatId  
    Public Overridable Property TaxCatId As String
        Get
            Return "" & m__Row("TaxCatId")
        End Get
        Set(value As String)
            ' Same 6-character width as LocationID.
            m__Row("TaxCatId") = Left(value, 6)
        End Set
    End Property
    '11  =NUMERIC   PhoneType,                  1    PhoneType  
    Public Overridable Property PhoneType
        Get
            ' NothingIfNull handles the cell before it is returned, so null handling differs from
            ' the string getters, which return "".
            Return NothingIfNull(m__Row("PhoneType"))
        End Get
        Set(value)
            ' NumericOrEmpty gets the table and column name along with the value, and its result
            ' is stored in the cell as it comes back.
            m__Row("PhoneType") = NumericOrEmpty(value, TABLE_NAME, "PhoneType")
        End Set
    End Property
    '12  =VARCHAR   Phone,                     30    Phone  
    Public Overridable Property Phone As String
        Get
            Return "" & m__Row("Phone")
        End Get
        Set(value As String)
            m__Row("Phone") = Left(value, 30)
        End Set
    End Property
    '13  =VARCHAR   PhoneDescription,          20    PhoneDesc  
    Public Overridable Property PhoneDescription As String
        Get
            Return "" & m__Row("PhoneDescription")
        End Get
        Set(value As String)
            m__Row("PhoneDescription") = Left(value, 20)
        End Set
    End Property
    '14  =NUMERIC   Phone2Type,                 1    Phone2Type  
    Public Overridable Property Phone2Type
        Get
            ' Same read path as PhoneType, for the second phone slot.
            Return NothingIfNull(m__Row("Phone2Type"))
        End Get
        Set(value)
            ' Same write path as PhoneType, with the column name changed, so each slot is handled
            ' on its own.
            m__Row("Phone2Type") = NumericOrEmpty(value, TABLE_NAME, "Phone2Type")
        End Set
    End Property
    '15  =VARCHAR   Phone2,                    30    Phone2  
    Public Overridable Property Phone2 As String
        Get
            Return "" & m__Row("Phone2")
        End Get
        Set(value As String)
            m__Row("Phone2") = Left(value, 30)
        End Set
    End Property
    '16  =VARCHAR   Phone2Desc,                20    Phone2Desc  
    Public Overridable Property Phone2Desc As String
        Get
            Return "" & m__Row("Phone2Desc")
        End Get
        Set(value As String)
            m__Row("Phone2Desc") = Left(value, 20)
        End Set
    End Property
    '17  =NUMERIC   Phone3Type,                 1    Phone3Type  
    Public Overridable Property Phone3Type
        Get
            ' Third phone slot, read the same way as PhoneType.
            Return NothingIfNull(m__Row("Phone3Type"))
        End Get
        Set(value)
            m__Row("Phone3Type") = NumericOrEmpty(value, TABLE_NAME, "Phone3Type")
        End Set
    End Property
    '18  =VARCHAR   Phone3,                    30    Phone3  
    Public Overridable Property Phone3 As String
        Get
            Return "" & m__Row("Phone3")
        End Get
        Set(value As String)
            m__Row("Phone3") = Left(value, 30)
        End Set
    End Property
    '19  =VARCHAR   Phone3Desc,                20    Phone3Desc  
    Public Overridable Property Phone3Desc As String
        Get
            Return "" & m__Row("Phone3Desc")
        End Get
        Set(value As String)
            m__Row("Phone3Desc") = Left(value, 20)
        End Set
    End Property
    '20  =NUMERIC   Phone4Type,                 1    Phone4Type  
    Public Overridable Property Phone4Type
        Get
            ' Fourth phone slot, read the same way as PhoneType.
            Return NothingIfNull(m__Row("Phone4Type"))
        End Get
        Set(value)
            m__Row("Phone4Type") = NumericOrEmpty(value, TABLE_NAME, "Phone4Type")
        End Set
    End Property
    '21  =VARCHAR   Phone4,                    30    Phone4  
    Public Overridable Property Phone4 As String
        Get
            Return "" & m__Row("Phone4")
        End Get
        Set(value As String)
            m__Row("Phone4") = Left(value, 30)
        End Set
    End Property
    '22  =VARCHAR   Phone4Desc,                20    Phone4Desc  
    Public Overridable Property Phone4Desc As String
        Get
            Return "" & m__Row("Phone4Desc")
        End Get
        Set(value As String)
            m__Row("Phone4Desc") = Left(value, 20)
        End Set
    End Property
    '23  =YESNO     Status,                    1    Status  
    Public Overridable Property Status
        Get
            ' YESNO column, read through NothingIfNull like the numeric ones rather than being
            ' forced to True or False here.
            Return NothingIfNull(m__Row("Status"))
        End Get
        Set(value)
            ' BooleanOrEmpty gets the table and column name along with the value, and its result
            ' is stored in the cell.
            m__Row("Status") = BooleanOrEmpty(value, TABLE_NAME, "Status")
        End Set
    End Property
    '24  =YESNO     Default,                   1    Default  
    Public Overridable Property [Default]
        Get
            Return NothingIfNull(m__Row("Default"))
        End Get
        Set(value)
            ' The column name itself is written without brackets, since it is only a string key
            ' into the row.
            m__Row("Default") = BooleanOrEmpty(value, TABLE_NAME, "Default")
        End Set
    End Property
    '25  =VARCHAR   HouseId,                    8    HouseId  
    Public Overridable Property HouseId As String
        Get
            Return "" & m__Row("HouseId")
        End Get
        Set(value As String)
            ' HouseId allows 8 characters, so a 10-character value keeps its first 8.
            m__Row("HouseId") = Left(value, 8)
        End Set
    End Property
    '26  =YESNO     DfltBill,                  1    DfltBill  
    Public Overridable Property DfltBill
        Get
            Return NothingIfNull(m__Row("DfltBill"))
        End Get
        Set(value)
            ' Same Boolean write path as Status and Default.
            m__Row("DfltBill") = BooleanOrEmpty(value, TABLE_NAME, "DfltBill")
        End Set
    End Property
    '27  =VARCHAR   Unused,                    76    place holder for Unused  
    Public Overridable Property Unused As String
        Get
            Return "" & m__Row("Unused")
        End Get
        Set(value As String)
            ' The widest text column at 76 characters, still cut by Left on write.
            m__Row("Unused") = Left(value, 76)
        End Set
    End Property
    '28  =VARCHAR   CreatedBy,                  3    CreatedBy  
    Public Overridable Property CreatedBy As String
        Get
            Return "" & m__Row("CreatedBy")
        End Get
        Set(value As String)
            ' Only 3 characters: "ADMIN" is stored as "ADM".
            m__Row("CreatedBy") = Left(value, 3)
        End Set
    End Property
    '29  =DATETIME  CreatedDate,                8    CreatedDate  
    Public Overridable Property CreatedDate
        Get
            ' Dates come back through NothingIfNull, so an empty date is whatever that helper
            ' gives for a null cell, not "".
            Return NothingIfNull(m__Row("CreatedDate"))
        End Get
        Set(value)
            ' DateOrEmpty gets the table and column name along with the value, and its result is
            ' stored in the cell.
            m__Row("CreatedDate") = DateOrEmpty(value, TABLE_NAME, "CreatedDate")
        End Set
    End Property
    '30  =VARCHAR   UpdatedBy,                  3    UpdatedBy  
    Public Overridable Property UpdatedBy As String
        Get
            Return "" & m__Row("UpdatedBy")
        End Get
        Set(value As String)
            ' Same 3-character limit as CreatedBy.
            m__Row("UpdatedBy") = Left(value, 3)
        End Set
    End Property
    '31  =DATETIME  UpdatedDate                 8    UpdatedDate  
    Public Overridable Property UpdatedDate
        Get
            Return NothingIfNull(m__Row("UpdatedDate"))
        End Get
        Set(value)
            ' Same date write path as CreatedDate; nothing in this class sets it on its own when
            ' other fields change.
            m__Row("UpdatedDate") = DateOrEmpty(value, TABLE_NAME, "UpdatedDate")
        End Set
    End Property
End Class
End Namespace
