' Wraps one lot/serial allocation for a sales order line. Quantity, location, weight and length
' sit on this object's own row. Lot number, expiration date, specification and reference live in a
' lot/serial record in the parent order's INVLotSerials collection, linked through
' GUIDINVLotSerial. Getters read through that link when it is set, and setters go through
' LotSerialRecordWithException, which can create the record. GenerateUpdateStatements lists the
' lot/serial record's commands first, then this row's command, prefixed with a lookup that
' resolves GUIDINVLotSerial by product and number. Delete only marks the row, so nothing reaches
' the database until statements are generated.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents
  Public Class SalesOrderDetailLot
    Implements IBusinessLogicObject, ISalesOrderDetailLot

    Public Event Deleted(ByVal [Object] As SalesOrderDetailLot)

    ''' <summary>
    ''' Creates a new row in the order's detail-lot table with a fresh GUID, copying the detail GUID
    ''' and product from the parent line so the lot starts with the same product as its line.
    ''' </summary>
    Friend Sub New(ByVal SalesOrderDetail As SalesOrderDetail)
      Row = New ACCTivate.Tables.tbOrderDetailLotDataRow(SalesOrderDetail.SalesOrder.SalesOrderDetailLotTable)
      Row.GUIDOrderDetailLot = Common.GetGUID()
      Row.GUIDOrderDetail = SalesOrderDetail.GUIDOrderDetail
      Row.GUIDProduct = SalesOrderDetail.GUIDProduct

      pSalesOrderDetail = SalesOrderDetail
    End Sub

    ''' <summary>
    ''' Wraps an existing DataRow as it stands; no columns are assigned here.
    ''' </summary>
    Friend Sub New(ByVal SalesOrderDetail As SalesOrderDetail, ByVal Row As DataRow)
      pSalesOrderDetail = SalesOrderDetail
      Me.Row = New ACCTivate.Tables.tbOrderDetailLotDataRow(Row)
    End Sub

    Public ReadOnly Property SalesOrderDetail() As SalesOrderDetail
      Get
        Return pSalesOrderDetail
      End Get
    End Property
    Private ReadOnly Property SalesOrderDetail1() As ISalesOrderDetail Implements ISalesOrderDetailLot.SalesOrderDetail
      Get
        Return SalesOrderDetail
      End Get
    End Property

    ''' <summary>
    ''' Null values are ignored entirely. The column passed on is picked in this order: "LotNumber"
    ''' maps to the lot/serial table's "Number" column, any other name found on the lot/serial table
    ''' uses that column, and everything else falls back to this row's own column.
    ''' </summary>
    Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As DataExchange.IConvert) Implements IBusinessLogicObject.SetProperty
      If Value Is Nothing Then Exit Sub

      Dim Columns As DataColumnCollection = pSalesOrderDetail.SalesOrder.INVLotSerials.Columns

      Dim [Column] As DataColumn
      If PropertyName = "LotNumber" Then
        [Column] = Columns("Number")
      ElseIf Columns.Contains(PropertyName) Then
        [Column] = Columns(PropertyName)
      Else
        Column = Row.DataColumns(PropertyName)
      End If

      Common.SetProperty(Me, PropertyName, Value, [Column], Converter)
    End Sub

    ''' <summary>
    ''' Builds the statements and runs them in a single call, so the lot/serial record and this row
    ''' are sent together.
    ''' </summary>
    Public Sub Update() Implements IBusinessLogicObject.Update
      Dim Statements As New ArrayList
      GenerateUpdateStatements(Statements)
      Session.Connections.ExecuteADODotNetCommands(Statements, True)
    End Sub
    Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
      Get
        Return Row.InDatabase
      End Get
    End Property
    Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
      Get
        Return Row.MarkedAsDeleted
      End Get
    End Property
    Public ReadOnly Property DataRow() As DataRow Implements IBusinessLogicObject.DataRow
      Get
        Return Row.DataRow
      End Get
    End Property
    Private ReadOnly Property DataRow1() As Object Implements ISalesOrderDetailLot.DataRow
      Get
        Return DataRow
      End Get
    End Property

    ''' <summary>
    ''' Only marks the row and notifies listeners; the row remains in its table until statements are
    ''' generated.
    ''' </summary>
    Public Sub Delete() Implements IBusinessLogicObject.Delete
      Row.MarkAsDeleted()

      RaiseEvent Deleted(Me)
    End Sub
    Public Sub GenerateUpdateStatements(ByVal Statements As System.Collections.ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
      ' Deleted rows skip the lot/serial record completely, so only this row's own command is
      ' produced for them.
      Dim LotSerialRecord As InventoryLotSerial = Nothing

      If Not Row.MarkedAsDeleted Then LotSerialRecord = Me.LotSerialRecord(False)

      ' Lot fields are copied from this row only when it carries a LotNumber column.
      If Not Row.MarkedAsDeleted AndAlso Row.DataColumns.Contains("LotNumber") Then
        ' Only for control type "N" or line type "D" (compared case-insensitively); other lines
        ' never get a record created here.
        If pSalesOrderDetail.InventoryControlType = "N" Or String.Compare(pSalesOrderDetail.LineType, "D", True) = 0 Then
          If LotSerialRecord Is Nothing Then
            LotSerialRecord = Me.LotSerialRecord(True)
            Me.Row("GUIDINVLotSerial") = Common.ToAdoDotNetGuid(LotSerialRecord.GUIDINVLotSerial)
          End If

          ' Appending "" turns DBNull into an empty string before it is assigned.
          LotSerialRecord.Number = Row("LotNumber") & ""
          LotSerialRecord.ExpirationDate = Common.IfNull(Row("ExpirationDate"))
          LotSerialRecord.Specification = Row("Specification") & ""
          LotSerialRecord.Reference = Row("Reference") & ""
        End If

        ' When the lot number was edited, the stored link is replaced with Guid.Empty instead of
        ' staying on the earlier lot.
        If Row.DataRow.Modified(Row.DataColumns("LotNumber")) Then
          Me.Row("GUIDINVLotSerial") = System.Guid.Empty
        End If
      End If

      ' The lot/serial record's commands are added ahead of this row's, so its insert or update
      ' comes first in the list.
      If LotSerialRecord IsNot Nothing Then LotSerialRecord.GenerateUpdateStatements(Statements)

      Dim SqlStatement As SqlClient.SqlCommand = Row.GenerateUpdateStatement(False)
      ' No command means nothing is added for this row.
      If SqlStatement Is Nothing Then Exit Sub

      ' The prefixed SELECT resets @GUIDINVLotSerial from tbINVLotSerial by product and number
      ' just before the row's own command. When no lot matches, the scalar subquery yields NULL.
      ' Making the parameter InputOutput lets the looked-up value replace the one that was passed
      ' in.
      If Not Row.MarkedAsDeleted AndAlso Me.Row.GUIDINVLotSerial <> "" Then
        SqlStatement.CommandText = "SELECT @GUIDINVLotSerial = (SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @Number) " & SqlStatement.CommandText
        SqlStatement.Parameters("@GUIDINVLotSerial").Direction = ParameterDirection.InputOutput

        ' The number comes from the row's LotNumber column when it exists; otherwise it is read
        ' through the linked record via LotNumber.
        If Row.DataColumns.Contains("LotNumber") Then
          SqlStatement.Parameters.Add("@Number", SqlDbType.VarChar).Value = Row.DataRow("LotNumber")
        Else
          SqlStatement.Parameters.Add("@Number", SqlDbType.VarChar).Value = LotNumber
        End If

        ' Added only when the generated command lacks it, which avoids a duplicate parameter name.
        If Not SqlStatement.Parameters.Contains("@GUIDProduct") Then SqlStatement.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDProduct)
      End If

      Statements.Add(SqlStatement)
    End Sub

#Region " Read-Write Properties "
    ''' <summary>
    ''' With the flag set, a qualifying line (control type "N" or line type "D") that has no link
    ''' gets a new record for its product and is linked to it. The function then returns the record
    ''' found by GUID, or Nothing when still unlinked.
    ''' </summary>
    Private Function LotSerialRecord(ByVal CreateForInvoicedOrDropShipIfNotFound As Boolean) As InventoryLotSerial
      Dim LotSerials As InventoryLotSerials = pSalesOrderDetail.SalesOrder.INVLotSerials

      If CreateForInvoicedOrDropShipIfNotFound AndAlso (pSalesOrderDetail.InventoryControlType = "N" Or String.Compare(pSalesOrderDetail.LineType, "D", True) = 0) AndAlso Row.GUIDINVLotSerial = "" Then

        Dim INVLotSerial As InventoryLotSerial = LotSerials.CreateRecord(Common.ToNullableGuid(GUIDProduct).Value)
        Row.GUIDINVLotSerial = INVLotSerial.GUIDINVLotSerial
      End If

      If Row.GUIDINVLotSerial = "" Then Return Nothing
      Return LotSerials.FindByGUIDINVLotSerial(Row.GUIDINVLotSerial)
    End Function
    ''' <summary>
    ''' Always asks for creation, so setters on a qualifying line create the record, while an
    ''' unlinked line of any other type throws.
    ''' </summary>
    Private Function LotSerialRecordWithException() As InventoryLotSerial
      Dim LotSerialRecord As InventoryLotSerial = Me.LotSerialRecord(True)
      If LotSerialRecord Is Nothing Then Throw New ACCTivateException("Lot/serial record not found")

      Return LotSerialRecord
    End Function

    ''' <summary>
    ''' The getter returns Nothing for an unlinked row without creating anything; the setter may
    ''' create the record or throw.
    ''' </summary>
    Public Property ExpirationDate() As Object
      Get
        If Row.GUIDINVLotSerial = "" Then
          Return Nothing
        Else
          Return LotSerialRecordWithException.ExpirationDate
        End If
      End Get
      Set(ByVal Value As Object)
        LotSerialRecordWithException.ExpirationDate = Value
      End Set
    End Property
    Private ReadOnly Property ExpirationDate1() As Object Implements ISalesOrderDetailLot.ExpirationDate
      Get
        Return ExpirationDate
      End Get
    End Property
    Private Sub SetExpirationDate(ByVal Value As Object) Implements ISalesOrderDetailLot.SetExpirationDate
      ExpirationDate = Value
    End Sub

    Public Property GUIDInvoiceDetail() As String
      Get
        Return Row.GUIDInvoiceDetail
      End Get
      Set(ByVal Value As String)
        Row.GUIDInvoiceDetail = Value
      End Set
    End Property

    ''' <summary>
    ''' With multiple bin locations the value is kept on this row; otherwise it is kept on the
    ''' lot/serial record, and an unlinked row reads as "".
    ''' </summary>
    Public Property Location() As String
      Get
        If pSalesOrderDetail.SalesOrder.MultipleBinLocations Then
          Return Row.Location & ""
        Else
          If Row.GUIDINVLotSerial = "" Then Return ""
          Return LotSerialRecordWithException.Location
        End If
      End Get
      Set(ByVal Value As String)
        ' Row.Location is written in both modes, but in single-location mode the getter reads from
        ' the lot/serial record instead. In multi mode the warehouse location GUID is resolved
        ' from the line's warehouse and the name.
        Row.Location = Value
        If pSalesOrderDetail.SalesOrder.MultipleBinLocations Then
          Row.GUIDWHLocation = "" & Common.DBGUIDToString(pSalesOrderDetail.SalesOrder.Session.Company.GetGUIDWHLocation(Common.StringToDBGUID(pSalesOrderDetail.GUIDWarehouse), Value, True))
          Row.Location = Value
        Else
          LotSerialRecordWithException.Location = Value
        End If
      End Set
    End Property
    ''' <summary>
    ''' Unlike the Location setter, single-location mode does nothing here when no record is linked,
    ''' rather than creating one or throwing.
    ''' </summary>
    Protected Friend Sub SetLocation(ByVal GUIDWHLocation As String, ByVal Location As String)
      If pSalesOrderDetail.SalesOrder.MultipleBinLocations Then
        Row.GUIDWHLocation = GUIDWHLocation
        Row.Location = Location
      Else
        Dim LotSerialRecord As InventoryLotSerial = Me.LotSerialRecord(False)

        If LotSerialRecord IsNot Nothing Then LotSerialRecord.Location = Location
      End If
    End Sub

    Public Property GUIDWHLocation() As String
      Get
        Return Row.GUIDWHLocation
      End Get
      Set(ByVal Value As String)
        ' Throws outside multi-location mode; the row's Location is then taken from the warehouse
        ' location's description, or "" when that GUID is unknown.
        If Not pSalesOrderDetail.SalesOrder.MultipleBinLocations Then Throw New ACCTivateException("Cannot set GUIDWHLocation if multiple location control configuration option is turned off.")

        Row.GUIDWHLocation = Value

        Dim WHLocationRow As DataRow = pSalesOrderDetail.SalesOrder.Session.Company.GetWHLocationDataRow(Common.StringToDBGUID(Value))
        If WHLocationRow Is Nothing Then
          Row.Location = ""
        Else
          Row.Location = "" & WHLocationRow("Description")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Returns "" both when unlinked and when the linked GUID is not in the collection, so unlike
    ''' the other read-through getters it never throws.
    ''' </summary>
    Public Property LotNumber() As String
      Get
        If Row.GUIDINVLotSerial = "" Then
          Return ""
        Else
          Dim LotSerialRecord As InventoryLotSerial

          LotSerialRecord = pSalesOrderDetail.SalesOrder.INVLotSerials.FindByGUIDINVLotSerial(Row.GUIDINVLotSerial)
          If LotSerialRecord Is Nothing Then Return ""

          Return LotSerialRecord.Number
        End If
      End Get
      Set(ByVal Value As String)
        ' An empty value clears the link; the record itself is left untouched.
        If Value = "" Then
          Me.Row.GUIDINVLotSerial = ""
        Else
          ' The record found by number supplies the GUID. The record then found by that GUID is
          ' given the same number whenever IsNotEqual reports a difference.
          Dim LotSerialRecord As InventoryLotSerial = Me.pSalesOrderDetail.SalesOrder.INVLotSerials.FindByNumber(Me.GUIDProduct, Value, True, True)
          Me.Row.GUIDINVLotSerial = LotSerialRecord.GUIDINVLotSerial

          Dim FoundLotSerialRecord As InventoryLotSerial = Me.pSalesOrderDetail.SalesOrder.INVLotSerials.FindByGUIDINVLotSerial(Me.Row.GUIDINVLotSerial)
          If FoundLotSerialRecord.Number.IsNotEqual(LotSerialRecord.Number, True) Then FoundLotSerialRecord.Number = LotSerialRecord.Number
        End If
      End Set
    End Property


    Public Property GUIDOrderDetail() As String
      Get
        Return Row.GUIDOrderDetail
      End Get
      Set(ByVal Value As String)
        Row.GUIDOrderDetail = Value
      End Set
    End Property

    Public Property GUIDProduct() As String
      Get
        Return Row.GUIDProduct
      End Get
      Set(ByVal Value As String)
        Row.GUIDProduct = Value
      End Set
    End Property

    Public Property Quantity() As Decimal Implements ISalesOrderDetailLot.Quantity
      Get
        Return Row.Quantity
      End Get
      Set(ByVal Value As Decimal)
        Row.Quantity = Value
      End Set
    End Property
    ''' <summary>
    ''' For example, a modified row whose quantity went from 5 to 8 gives 3, and a new row with 4
    ''' gives 4. Unchanged or deleted rows give 0.
    ''' </summary>
    Public ReadOnly Property QuantityAdjustment() As Decimal
      Get
        If Row.DataRow.RowState = DataRowState.Modified Then
          Return Quantity - Common.CDec2(Row.DataRow("Quantity", DataRowVersion.Original))

        ElseIf Row.DataRow.RowState = DataRowState.Added Then
          Return Quantity

        End If

        Return 0
      End Get
    End Property

    ''' <summary>
    ''' Same pattern as ExpirationDate: "" when unlinked, otherwise the value read through the
    ''' record, which throws if it is missing.
    ''' </summary>
    Public Property Reference() As String
      Get
        If Row.GUIDINVLotSerial = "" Then
          Return ""
        Else
          Return LotSerialRecordWithException.Reference
        End If
      End Get
      Set(ByVal Value As String)
        LotSerialRecordWithException.Reference = Value
      End Set
    End Property
    Public Property Specification() As String
      Get
        If Row.GUIDINVLotSerial = "" Then
          Return ""
        Else
          Return LotSerialRecordWithException.Specification
        End If
      End Get
      Set(ByVal Value As String)
        LotSerialRecordWithException.Specification = Value
      End Set
    End Property

    ''' <summary>
    ''' Setting this directly links a record without the number lookup done by LotNumber.
    ''' </summary>
    Public Property GUIDINVLotSerial() As String
      Get
        Return Row.GUIDINVLotSerial
      End Get
      Set(ByVal Value As String)
        Row.GUIDINVLotSerial = Value
      End Set
    End Property

    Public ReadOnly Property GUIDOrderDetailLot() As String
      Get
        Return Row.GUIDOrderDetailLot
      End Get
    End Property

    Public Property Weight() As Object
      Get
        Return Me.Row.Weight
      End Get
      Set(ByVal Value As Object)
        Me.Row.Weight = Value
      End Set
    End Property
    Private ReadOnly Property Weight1() As Object Implements ISalesOrderDetailLot.Weight
      Get
        Return Weight
      End Get
    End Property
    Private Sub ISalesOrderDetailLot_SetWeight(ByVal Value As Object) Implements ISalesOrderDetailLot.SetWeight
      Weight = Value
    End Sub

    Public Property Length() As Decimal?
      Get
        Return Me.Row.Length
      End Get
      Set(ByVal Value As Decimal?)
        Me.Row.Length = Value
      End Set
    End Property
    Private ReadOnly Property Length1() As Object Implements ISalesOrderDetailLot.Length
      Get
        Return Me.Length
      End Get
    End Property
    ''' <summary>
    ''' CType turns Nothing into an empty Decimal? and unboxes a decimal value; any other object
    ''' fails the conversion.
    ''' </summary>
    Private Sub ISalesOrderDetailLot_SetLength(ByVal Value As Object) Implements ISalesOrderDetailLot.SetLength
      Length = CType(Value, System.Nullable(Of Decimal))
    End Sub

#End Region

#Region " Properties "
    ''' <summary>
    ''' Log and Session come from the parent order, so every lot of that order shares them.
    ''' </summary>
    Private ReadOnly Property Log() As DataExchange.Log Implements IBusinessLogicObject.Log
      Get
        Return pSalesOrderDetail.SalesOrder.Log
      End Get
    End Property

    Public ReadOnly Property Session() As Session Implements IBusinessLogicObject.Session
      Get
        Return pSalesOrderDetail.SalesOrder.Session
      End Get
    End Property

#End Region

#Region " Local Variables "
    ''' <summary>
    ''' The parent line, set by both constructors; every order-level lookup (lot/serial collection,
    ''' tables, configuration) goes through it.
    ''' </summary>
    Private pSalesOrderDetail As SalesOrderDetail
#End Region

#Region " SQL Tables "
    ''' <summary>
    ''' Typed wrapper over this lot's own table row, holding every column stored directly on the
    ''' allocation.
    ''' </summary>
    Private Row As ACCTivate.Tables.tbOrderDetailLotDataRow

#End Region

  End Class
End Namespace
