' Keeps an in-memory set of inventory lot/serial records. Each record is a tbINVLotSerial row
' paired with an InventoryLotSerial wrapper in a dictionary keyed by row. Two sorted DataViews
' over the same table give lookups by product and number, and by the record's own GUID. A lookup
' that misses can read the row from the database, import it and register its wrapper, and
' FindByNumber can also create a new record. Saving collects one SQL command per row into a list
' that the session's connections run: a delete, or an update-or-insert keyed on GUIDINVLotSerial.
' The company's multiple-bin-locations setting, read once at construction, decides whether the
' Location column is used.
Option Compare Binary
Option Explicit On
Option Strict On

Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivateAppInterfaces

Imports ACCTivateApp.ACCTivate.Tables

Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Documents
    ''' <summary>
    ''' Owns the lot/serial table, and the wrapper and lookup views built over it. Wrappers reach
    ''' the session, log and bin setting through this parent.
    ''' </summary>
    Public Class InventoryLotSerials : Implements IInventoryLotSerials

        Protected m_Session As Session
        Protected m_LotSerialTable As DataTable
        ''' <summary>
        ''' Every row in m_LotSerialTable must have an entry here, because GenerateUpdateStatements
        ''' and the Find methods index this dictionary by row. Rows enter only through Init,
        ''' CreateRecord and the two Find methods, which add the wrapper each time.
        ''' </summary>
        Protected m_Children As Dictionary(Of DataRow, InventoryLotSerial) = New Dictionary(Of DataRow, InventoryLotSerial)
        ''' <summary>
        ''' Sorted on GUIDProduct then Number, so FindRow takes both keys in that order. Both views
        ''' show current rows, so a row added to the table becomes findable at once.
        ''' </summary>
        Protected m_LotSerialByGUIDProductNumber As DataView
        Protected m_LotSerialByGUIDINVLotSerial As DataView
        ''' <summary>
        ''' Read once in Init; a later change to the company option has no effect on an existing
        ''' collection.
        ''' </summary>
        Protected m_bMultipleBinLocations As Boolean
        Protected m_Log As Log

        Public Sub New(ByVal Session As Session)
            Init(Session, tbINVLotSerialDataRow.NewTable)
        End Sub
        Public Sub New(ByVal Session As Session, ByVal LotSerialTable As DataTable)
            Init(Session, LotSerialTable)
        End Sub
        <CLSCompliant(False)>
        Public Sub New(ByVal Session As Session, ByVal LotSerialRS As ADODB.Recordset)
            Dim Table As DataTable = tbINVLotSerialDataRow.NewTable
            CopyRecordsetToDataTable(LotSerialRS, Table, True, Nothing, Nothing, Nothing)
            Init(Session, Table)
        End Sub
        ''' <summary>
        ''' Removes lot/serial records that no transaction detail and no order detail lot refers to.
        ''' The IS NULL filters matter: a single NULL in a NOT IN list makes the condition unknown
        ''' for every row, and nothing would be deleted.
        ''' </summary>
        Public Shared Sub DeleteOrphans(ByVal Session As Session)
            Session.Connections.ExecuteADODotNetCommand("DELETE FROM tbINVLotSerial " & _
                                            "WHERE NOT GUIDINVLotSerial IN ( " & _
                                                "SELECT DISTINCT GUIDINVLotSerial FROM tbINVTransactionDetail WHERE NOT GUIDINVLotSerial IS NULL " & _
                                                "UNION SELECT DISTINCT GUIDINVLotSerial FROM tbOrderDetailLot WHERE NOT GUIDINVLotSerial IS NULL )")
        End Sub
        Private Sub Init(ByVal Session As Session, ByVal LotSerialTable As DataTable)
            m_Session = Session
            m_bMultipleBinLocations = m_Session.Company.IsMultipleBinLocationsEnabled()
            m_LotSerialTable = LotSerialTable
            m_LotSerialByGUIDProductNumber = New DataView(m_LotSerialTable, "", "GUIDProduct, Number", DataViewRowState.CurrentRows)
            m_LotSerialByGUIDINVLotSerial = New DataView(m_LotSerialTable, "", "GUIDINVLotSerial", DataViewRowState.CurrentRows)
            ' Rows already in the supplied table get their wrappers here, so the dictionary covers
            ' the whole table from the start.
            For Each Row As DataRow In LotSerialTable.Rows
                Dim LotSerial As InventoryLotSerial = New InventoryLotSerial(Me, Row)
                m_Children.Add(Row, LotSerial)
            Next
        End Sub

        Friend ReadOnly Property Columns() As System.Data.DataColumnCollection
            Get
                Return m_LotSerialTable.Columns
            End Get
        End Property
        Public Property Session() As Session
            Get
                Return m_Session
            End Get
            Set(ByVal value As Session)
                m_Session = value
            End Set
        End Property
        Protected Friend ReadOnly Property MultipleBinLocationsEnabled() As Boolean
            Get
                Return m_bMultipleBinLocations
            End Get
        End Property

        Private Property ISession_Session() As ISession _
            Implements IInventoryLotSerials.Session
            Get
                Return m_Session
            End Get
            Set(value As ISession)
                ' The interface setter accepts any ISession but casts it to Session, so a value of
                ' another type fails at this cast.
                m_Session = CType(value, Session)
            End Set
        End Property
        Public Property Log() As Log _
            Implements IInventoryLotSerials.Log
            Get
                Return m_Log
            End Get
            Set(value As Log)
                m_Log = value
            End Set
        End Property

        ''' <summary>
        ''' Creates a record with a new GUID for the given product and no number yet. The wrapper is
        ''' registered before Rows.Add, so the row is already in the dictionary when it appears in
        ''' the views.
        ''' </summary>
        Public Function CreateRecord(ByVal GUIDProduct As Guid) As InventoryLotSerial
            Dim Row As DataRow = m_LotSerialTable.NewRow
            Row("GUIDINVLotSerial") = GetGUID()
            Row("GUIDProduct") = GUIDProduct
            Dim LotSerial As New InventoryLotSerial(Me, Row)
            m_Children.Add(Row, LotSerial)
            m_LotSerialTable.Rows.Add(Row)
            Return LotSerial
        End Function
        ''' <summary>
        ''' Builds every row's command and runs the whole list in a single call on the session's
        ''' connections.
        ''' </summary>
        Public Sub Update()
            Dim Statements As New ArrayList
            GenerateUpdateStatements(Statements)
            Session.Connections.ExecuteADODotNetCommands(Statements, True)
        End Sub
        Public Sub AcceptChanges()
            m_LotSerialTable.AcceptChanges()
        End Sub
        ''' <summary>
        ''' Walks every row in the table, and each wrapper adds its own command. A row added to the
        ''' table by other means has no wrapper, and the dictionary lookup throws.
        ''' </summary>
        Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
            For Each Row As DataRow In m_LotSerialTable.Rows
                m_Children(Row).GenerateUpdateStatements(Statements)
            Next
        End Sub
        ''' <summary>
        ''' Aligns local GUIDs with the database. For each current row it looks up the stored record
        ''' with the same product and number. If one exists under a different GUID, the local row
        ''' takes that GUID. The query runs on the session's ADO.NET connection and transaction, is
        ''' prepared once, and only its parameter values change per row.
        ''' </summary>
        Public Sub RefreshGUIDs()
            Using cmd As New SqlCommand("SELECT @GUIDINVLotSerial = GUIDINVLotSerial " & _
                                        "FROM tbINVLotSerial " & _
                                        "WHERE GUIDProduct = @GUIDProduct AND Number = @Number", _
                                        Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
                cmd.Parameters.Add("@GUIDINVLotSerial", SqlDbType.UniqueIdentifier).Direction = ParameterDirection.Output
                cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier)
                cmd.Parameters.Add("@Number", SqlDbType.VarChar, 40)
                cmd.Prepare()
                For Each RowView As DataRowView In m_LotSerialTable.DefaultView
                    cmd.Parameters("@GUIDProduct").Value = RowView("GUIDProduct")
                    cmd.Parameters("@Number").Value = RowView("Number")
                    cmd.ExecuteNonQuery()
                    ' @GUIDINVLotSerial is output-only, so when no stored record matches it comes
                    ' back DBNull and the local GUID is kept.
                    Dim NewGUIDINVLotSerial As Object = cmd.Parameters("@GUIDINVLotSerial").Value
                    If Not IsDBNull(NewGUIDINVLotSerial) AndAlso CType(RowView("GUIDINVLotSerial"), Guid) <> CType(NewGUIDINVLotSerial, Guid) Then
                        ' Rewriting the GUID re-sorts that row in the GUID view. The dictionary is
                        ' keyed by the DataRow itself, so it is unaffected.
                        RowView("GUIDINVLotSerial") = NewGUIDINVLotSerial
                    End If
                Next
            End Using
        End Sub
        ''' <summary>
        ''' Returns Nothing when either key is empty. The lookup order is memory, then the database
        ''' (when SearchDatabase or CreateIfNotFound is set), then a new record (when
        ''' CreateIfNotFound is set). Because of this order, a create never duplicates a record that
        ''' is already stored.
        ''' </summary>
        Public Function FindByNumber(ByVal GUIDProduct As String, ByVal Number As String, ByVal SearchDatabase As Boolean, ByVal CreateIfNotFound As Boolean) As InventoryLotSerial
            If GUIDProduct = "" Or Number = "" Then Return Nothing
            ' The string GUID is converted with ToAdoDotNetGuid to match the view's GUIDProduct
            ' key.
            Dim Row As DataRow = m_LotSerialByGUIDProductNumber.FindRow(GUIDProduct.ToAdoDotNetGuid, Number)
            If Row Is Nothing AndAlso (SearchDatabase OrElse CreateIfNotFound) Then
                Row = tbINVLotSerialDataRow.OpenDataRowByGUIDProductNumber(m_Session.Connections, "*", GUIDProduct, Number)
                If Not Row Is Nothing Then
                    ' The imported copy, not the row read from the database, becomes the key and
                    ' is wrapped, since only the copy belongs to m_LotSerialTable.
                    Row = m_LotSerialTable.ImportRowEx(Row)
                    m_Children.Add(Row, New InventoryLotSerial(Me, Row))
                End If
            End If
            ' A new record gets a fresh GUID, the requested product and number, and a wrapper
            ' registered before the row is added to the table.
            If Row Is Nothing AndAlso CreateIfNotFound Then
                Row = m_LotSerialTable.NewRow
                Dim LotSerialRow As tbINVLotSerialDataRow = New tbINVLotSerialDataRow(Row)
                LotSerialRow.GUIDINVLotSerial = GetGUID()
                LotSerialRow.GUIDProduct = GUIDProduct
                LotSerialRow.Number = Number
                m_Children.Add(Row, New InventoryLotSerial(Me, Row))
                m_LotSerialTable.Rows.Add(Row)
            End If
            Return If(Row Is Nothing, Nothing, m_Children(Row))
        End Function
        Private Function ISession_FindByNumber(sGUIDProduct As String, sNumber As String, bSearchDatabase As Boolean, bCreateIfNotFound As Boolean) As IInventoryLotSerial _
            Implements IInventoryLotSerials.FindByNumber
            Return FindByNumber(sGUIDProduct, sNumber, bSearchDatabase, bCreateIfNotFound)
        End Function
        ''' <summary>
        ''' Same pattern as FindByNumber, but a miss in memory always goes to the database, and no
        ''' record is ever created. An empty GUID returns Nothing.
        ''' </summary>
        Public Function FindByGUIDINVLotSerial(ByVal GUIDINVLotSerial As String) As InventoryLotSerial
            If GUIDINVLotSerial = "" Then Return Nothing
            Dim Row As DataRow = m_LotSerialByGUIDINVLotSerial.FindRow(GUIDINVLotSerial.ToAdoDotNetGuid)
            If Row Is Nothing Then
                Row = tbINVLotSerialDataRow.OpenDataRowByGUIDINVLotSerial(m_Session.Connections, "*", GUIDINVLotSerial)
                If Not Row Is Nothing Then
                    Row = m_LotSerialTable.ImportRowEx(Row)
                    m_Children.Add(Row, New InventoryLotSerial(Me, Row))
                End If
            End If
            Return If(Row Is Nothing, Nothing, m_Children(Row))
        End Function
        Private Function ISession_FindByGUIDINVLotSerial(sGUIDINVLotSerial As String) As IInventoryLotSerial _
            Implements IInventoryLotSerials.FindByGUIDINVLotSerial
            Return FindByGUIDINVLotSerial(sGUIDINVLotSerial)
        End Function

    End Class

    ''' <summary>
    ''' A thin wrapper over one tbINVLotSerial row. Reads and writes go straight to the row, and the
    ''' parent supplies the session, log and bin setting.
    ''' </summary>
    Public Class InventoryLotSerial : Implements IInventoryLotSerial, IBusinessLogicObject

        Private m_Parent As InventoryLotSerials
        Private m_Row As tbINVLotSerialDataRow

        Public Sub New(ByVal Parent As InventoryLotSerials, ByVal Row As DataRow)
            m_Parent = Parent
            m_Row = New tbINVLotSerialDataRow(Row)
        End Sub

        Public ReadOnly Property GUIDINVLotSerial() As String Implements IInventoryLotSerial.GUIDINVLotSerial
            Get
                Return m_Row.GUIDINVLotSerial
            End Get
        End Property
        Public ReadOnly Property GUIDProduct() As String Implements IInventoryLotSerial.GUIDProduct
            Get
                Return m_Row.GUIDProduct
            End Get
        End Property
        Public Property Number() As String Implements IInventoryLotSerial.Number
            Get
                Return m_Row.Number
            End Get
            Set(ByVal Value As String)
                m_Row.Number = Value
            End Set
        End Property
        Public Property ExpirationDate() As Object
            Get
                Return m_Row.ExpirationDate
            End Get
            Set(ByVal Value As Object)
                m_Row.ExpirationDate = Value
            End Set
        End Property
        Private ReadOnly Property IInventoryLotSerial_ExpirationDate() As Object Implements IInventoryLotSerial.ExpirationDate
            Get
                Return m_Row.ExpirationDate
            End Get
        End Property
        Private Sub IInventoryLotSerial_SetExpirationDate(ByVal Value As Object) Implements IInventoryLotSerial.SetExpirationDate
            ExpirationDate = Value
        End Sub
        Public Property Reference() As String Implements IInventoryLotSerial.Reference
            Get
                Return m_Row.Reference
            End Get
            Set(ByVal Value As String)
                m_Row.Reference = Value
            End Set
        End Property
        Public Property Specification() As String Implements IInventoryLotSerial.Specification
            Get
                Return m_Row.Specification
            End Get
            Set(ByVal Value As String)
                m_Row.Specification = Value
            End Set
        End Property
        ''' <summary>
        ''' When multiple bin locations are enabled, location lives at the inventory level, so both
        ''' get and set throw NotSupportedException and the column is left out of the SQL below.
        ''' </summary>
        Public Property Location() As String Implements IInventoryLotSerial.Location
            Get
                If m_Parent.MultipleBinLocationsEnabled Then Throw New NotSupportedException("Locations are tracked at the inventory level since multiple location control is enabled")
                Return m_Row.Location
            End Get
            Set(value As String)
                If m_Parent.MultipleBinLocationsEnabled Then Throw New NotSupportedException("Locations are tracked at the inventory level since multiple location control is enabled")
                m_Row.Location = value
            End Set
        End Property
        Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
            Get
                Return m_Row.DataRow
            End Get
        End Property
        ''' <summary>
        ''' Only marks the row; nothing is removed until GenerateUpdateStatements produces a DELETE
        ''' and that command runs.
        ''' </summary>
        Public Sub Delete() Implements IBusinessLogicObject.Delete
            m_Row.MarkAsDeleted()
        End Sub
        Public Sub Update() Implements IBusinessLogicObject.Update
            Dim Statements As New ArrayList
            GenerateUpdateStatements(Statements)
            m_Parent.Session.Connections.ExecuteADODotNetCommands(Statements, True)
        End Sub
        Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
            Get
                Return m_Row.InDatabase
            End Get
        End Property
        Private ReadOnly Property IBusinessLogicObject_Log() As Log Implements IBusinessLogicObject.Log
            Get
                Return m_Parent.Log
            End Get
        End Property
        Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
            Get
                Return m_Row.MarkedAsDeleted
            End Get
        End Property
        ''' <summary>
        ''' The column with the same name as the property is handed to Common.SetProperty along with
        ''' the converter.
        ''' </summary>
        Public Sub SetProperty(ByVal PropertyName As String, _
                               ByVal Value As Object, _
                               ByVal Converter As IConvert) _
            Implements IBusinessLogicObject.SetProperty
            Common.SetProperty(Me, PropertyName, Value, m_Row.DataRow.Table.Columns(PropertyName), Converter)
        End Sub
        Private ReadOnly Property IBusinessLogicObject_Session() As Session Implements IBusinessLogicObject.Session
            Get
                Return m_Parent.Session
            End Get
        End Property

        ''' <summary>
        ''' A deleted record produces a DELETE only if it exists in the database; a deleted record
        ''' that was never saved produces nothing. Any other record produces one command that
        ''' updates the row if its GUID is already stored and inserts it otherwise.
        ''' </summary>
        Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IInventoryLotSerial.GenerateUpdateStatements, IBusinessLogicObject.GenerateUpdateStatements
            If MarkedAsDeleted Then
                If InDatabase Then
                    Dim Cmd As New SqlCommand
                    Cmd.CommandText = "DELETE FROM tbINVLotSerial WHERE GUIDINVLotSerial = @GUIDINVLotSerial"
                    ' The Original version is used so the DELETE targets the GUID the record was
                    ' loaded with.
                    Cmd.Parameters.Add("@GUIDINVLotSerial", SqlDbType.UniqueIdentifier).Value = m_Row("GUIDINVLotSerial", DataRowVersion.Original)
                    Statements.Add(Cmd)
                End If
            Else
                Dim ExistsStatement As String = "SELECT * FROM tbINVLotSerial WHERE GUIDINVLotSerial=@GUIDINVLotSerial"
                Dim InsertStatement As String = "INSERT INTO tbINVLotSerial(GUIDINVLotSerial,GUIDProduct,Number,ExpirationDate,Reference,Specification" & If(m_Parent.MultipleBinLocationsEnabled, "", ",Location") & _
                                                ")VALUES(@GUIDINVLotSerial,@GUIDProduct,@Number,@ExpirationDate,@Reference,@Specification" & If(m_Parent.MultipleBinLocationsEnabled, "", ",@Location") & ")"
                ' The UPDATE never rewrites GUIDProduct, so a stored record keeps the product it
                ' was inserted with.
                Dim UpdateStatement As String = "UPDATE tbINVLotSerial SET Number=@Number,ExpirationDate=@ExpirationDate,Reference=@Reference,Specification=@Specification" & _
                                                If(m_Parent.MultipleBinLocationsEnabled, "", ", Location=@Location") & _
                                                " WHERE GUIDINVLotSerial=@GUIDINVLotSerial"
                Dim Cmd As New SqlCommand
                Cmd.CommandText = "IF EXISTS({0}) {1} ELSE {2}".FormatWith(ExistsStatement, UpdateStatement, InsertStatement)
                Cmd.Parameters.Add("@GUIDINVLotSerial", SqlDbType.UniqueIdentifier).Value = m_Row("GUIDINVLotSerial")
                Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = m_Row("GUIDProduct")
                ' When the row state includes Modified, this carries the number as it was before
                ' the edits; otherwise it carries the current number.
                Cmd.Parameters.Add("@OriginalNumber", SqlDbType.VarChar).Value = If((m_Row.DataRow.RowState And DataRowState.Modified) <> 0, m_Row("Number", DataRowVersion.Original), m_Row("Number"))
                Cmd.Parameters.Add("@Number", SqlDbType.VarChar).Value = m_Row("Number")
                Cmd.Parameters.Add("@ExpirationDate", SqlDbType.DateTime).Value = m_Row("ExpirationDate")
                Cmd.Parameters.Add("@Reference", SqlDbType.VarChar).Value = m_Row("Reference")
                Cmd.Parameters.Add("@Specification", SqlDbType.VarChar).Value = m_Row("Specification")
                If Not m_Parent.MultipleBinLocationsEnabled Then Cmd.Parameters.AddWithValue("@Location", m_Row("Location"))
                Statements.Add(Cmd)
            End If
        End Sub

    End Class

End Namespace
