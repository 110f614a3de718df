' Represents one lot/serial and bin assignment under a sales order detail line, held in a
' tbOrderDetailLotDataRow in the order's shared lot table. Lot attributes such as number,
' expiration date, reference and specification are not kept on that row but in an
' InventoryLotSerial record from the order's INVLotSerials collection, reached through
' GUIDINVLotSerial. Location is kept on the row when multiple bin locations are enabled, and on
' the lot record otherwise. GenerateUpdateStatements queues the lot record's statements before the
' row's own command, and that command's SQL looks the lot GUID up again by product and number when
' it runs.
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.DataExchange.BusinessLogicTools
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.Documents
Public Class SalesOrderDetailLot
    Implements IBusinessLogicObject
    Implements ACCTivateApp.ACCTivateAppInterfaces.ISalesOrderDetailLot

    Public Property GUIDINVLotSerial As String
        Get
            Return dp.GUIDINVLotSerial
        End Get
        Set(ByVal Value As String)
            dp.GUIDINVLotSerial = Value
        End Set
    End Property

    ''' <summary>
    ''' Raised by Delete with this object as its argument, after the row has been marked.
    ''' </summary>
    Public Event Deleted(ByVal TradingPartnership As SalesOrderDetailLot)

    ''' <summary>
    ''' Starts a new row in the order's SalesOrderDetailLotTable with a fresh GUID, copying the
    ''' detail line's GUID and product. Multiple bin locations count as enabled only when the
    ''' company option is on and the license allows it.
    ''' </summary>
    Friend Sub New(ByVal SalesOrderDetail As SalesOrderDetail)
        dp = New tbOrderDetailLotDataRow(SalesOrderDetail.SalesOrder.SalesOrderDetailLotTable)
        dp.GUIDOrderDetailLot = GetGUID()
        dp.GUIDOrderDetail = SalesOrderDetail.GUIDOrderDetail
        dp.GUIDProduct = SalesOrderDetail.GUIDProduct
        pSalesOrderDetail = SalesOrderDetail
        m_bMultipleBinLocations = pSalesOrderDetail.SalesOrder.Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") _
          AndAlso pSalesOrderDetail.SalesOrder.Session.Application.License().IsAuthorized(ACCTivateAppInterfaces.LicenseOption.MultipleBinLocations)
    End Sub

    ''' <summary>
    ''' Wraps a row that is already loaded, keeping its keys as they are; the bin flag is computed
    ''' the same way as for a new row.
    ''' </summary>
    Friend Sub New(ByVal SalesOrderDetail As SalesOrderDetail, ByVal Row As DataRow)
        pSalesOrderDetail = SalesOrderDetail
        dp = New tbOrderDetailLotDataRow(Row)
        m_bMultipleBinLocations = pSalesOrderDetail.SalesOrder.Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") _
          AndAlso pSalesOrderDetail.SalesOrder.Session.Application.License().IsAuthorized(ACCTivateAppInterfaces.LicenseOption.MultipleBinLocations)
    End Sub

    Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, _
      ByVal Converter As DataExchange.IConvert) Implements IBusinessLogicObject.SetProperty
        ' A Nothing value leaves the property unchanged.
        If Value Is Nothing Then Exit Sub
        Dim oProp As DataColumn
        With pSalesOrderDetail.SalesOrder.INVLotSerials.Columns
            ' The column chosen supplies type information for conversion. LotNumber maps to the
            ' lot table's Number column, other names found in the lot table use that table's
            ' column, and the rest fall back to this row's own columns.
            If PropertyName = "LotNumber" Then
                oProp = .Item("Number")
            Else
                If .Contains(PropertyName) Then
                    oProp = .Item(PropertyName)
                Else
                    oProp = dp.DataColumns.Item(PropertyName)
                End If
            End If
        End With
        Common.SetProperty(Me, PropertyName, Value, oProp, Converter)
    End Sub

    ''' <summary>
    ''' Taken from the parent detail line, not from this row.
    ''' </summary>
    Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
        Get
            Return pSalesOrderDetail.InDatabase
        End Get
    End Property

    Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
        Get
            Return dp.MarkedAsDeleted
        End Get
    End Property

    ''' <summary>
    ''' Only marks the row; the deletion reaches the database through the command built later in
    ''' GenerateUpdateStatements.
    ''' </summary>
    Public Sub Delete() Implements IBusinessLogicObject.Delete
        dp.MarkAsDeleted()
        RaiseEvent Deleted(Me)
    End Sub

    Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
        Dim oSerialRow As InventoryLotSerial = Nothing
        If Not dp.MarkedAsDeleted Then
            oSerialRow = LotSerialRecord(False)
        End If
        ' A LotNumber column exists only on some rows, and it carries lot values to copy into the
        ' lot record. A deleted row skips this and keeps no lot record.
        If Not dp.MarkedAsDeleted AndAlso dp.DataColumns.Contains("LotNumber") Then
            ' For non-inventory-controlled lines ("N") or drop-ship lines ("D", any case), the lot
            ' record is created on demand and refreshed from the row's LotNumber, ExpirationDate,
            ' Specification and Reference values.
            If pSalesOrderDetail.InventoryControlType = "N" Or String.Compare(pSalesOrderDetail.LineType, "D", True) = 0 Then
                If oSerialRow Is Nothing Then
                    oSerialRow = LotSerialRecord(True)
                    dp("GUIDINVLotSerial") = ToAdoDotNetGuid(oSerialRow.GUIDINVLotSerial)
                End If
                oSerialRow.Number = dp("LotNumber") & ""
                oSerialRow.ExpirationDate = IfNull(dp("ExpirationDate"), Nothing, Nothing)
                oSerialRow.Specification = dp("Specification") & ""
                oSerialRow.Reference = dp("Reference") & ""
            End If
            ' After a lot number edit the stored reference is reset, and the command's SQL below
            ' then resolves the GUID from product and number.
            If dp.DataRow.Modified(dp.DataColumns("LotNumber")) Then
                dp("GUIDINVLotSerial") = Guid.Empty
            End If
        End If
        ' The lot record's statements are queued ahead of this row's command, so the lookup by
        ' product and number can find a lot record inserted in the same batch when the list runs
        ' in order.
        If Not oSerialRow Is Nothing Then
            oSerialRow.GenerateUpdateStatements(Statements)
        End If
        ' When no command comes back, nothing is queued for this row.
        Dim oCmd As SqlCommand = dp.GenerateUpdateStatement(True)
        If Not oCmd Is Nothing Then
            If Not dp.MarkedAsDeleted AndAlso dp.GUIDINVLotSerial <> "" Then
                ' The prepended SELECT overwrites @GUIDINVLotSerial with the tbINVLotSerial row
                ' that matches product and number. If no row matches, the scalar subquery yields
                ' NULL, and that is the value written.
                oCmd.CommandText = "SELECT @GUIDINVLotSerial = (SELECT GUIDINVLotSerial" _
                  & " FROM tbINVLotSerial" _
                  & " WHERE GUIDProduct = @GUIDProduct" _
                  & " AND Number = @Number) " _
                  & oCmd.CommandText
                ' InputOutput lets the SELECT assign the parameter before the generated statement
                ' uses it.
                oCmd.Parameters("@GUIDINVLotSerial").Direction = ParameterDirection.InputOutput
                If dp.DataColumns.Contains("LotNumber") Then
                    ' The number comes from the row's own LotNumber column when it has one.
                    ' Otherwise it comes from the LotNumber property, which reads the referenced
                    ' lot record.
                    oCmd.Parameters.Add("@Number", SqlDbType.VarChar).Value = dp.DataRow("LotNumber")
                Else
                    oCmd.Parameters.Add("@Number", SqlDbType.VarChar).Value = LotNumber
                End If
                ' The product parameter is added only when the generated command lacks it, so no
                ' duplicate is added.
                If Not oCmd.Parameters.Contains("@GUIDProduct") Then
                    oCmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid( _
                     GUIDProduct)
                End If
            End If
            Statements.Add(oCmd)
        End If
    End Sub

    ''' <summary>
    ''' Creates a lot record only when asked to, only for "N" or drop-ship lines, and only when no
    ''' reference is set yet; the new GUID is stored on the row. It returns Nothing when the row has
    ''' no reference, or when the referenced record isn't in the collection.
    ''' </summary>
    Private Function LotSerialRecord(ByVal CreateForInvoicedOrDropShipIfNotFound As Boolean) _
     As InventoryLotSerial
        Dim oSerials As InventoryLotSerials = pSalesOrderDetail.SalesOrder.INVLotSerials
        Dim oSerialRow As InventoryLotSerial
        If CreateForInvoicedOrDropShipIfNotFound AndAlso _
         (pSalesOrderDetail.InventoryControlType = "N" Or String.Compare(pSalesOrderDetail.LineType, "D", True) = 0) _
         AndAlso dp.GUIDINVLotSerial = "" Then
            oSerialRow = oSerials.CreateRecord(ToNullableGuid(GUIDProduct).Value)
            dp.GUIDINVLotSerial = oSerialRow.GUIDINVLotSerial
        End If
        If dp.GUIDINVLotSerial = "" Then
            Return Nothing
        Else
            Return oSerials.FindByGUIDINVLotSerial(dp.GUIDINVLotSerial)
        End If
    End Function

    ''' <summary>
    ''' Because it passes True, setting a lot attribute on an "N" or drop-ship line creates the
    ''' record first. Other lines with no matching record throw.
    ''' </summary>
    Private Function LotSerialRecordWithException() As InventoryLotSerial
        Dim oRow As InventoryLotSerial = LotSerialRecord(True)
        If oRow Is Nothing Then
            Throw New ACCTivateException("Lot/serial record not found")
        End If
        Return oRow
    End Function

    ''' <summary>
    ''' Reads give Nothing when there is no lot reference, but throw when a reference is set and its
    ''' record is missing.
    ''' </summary>
    Public Property ExpirationDate As Object Implements ACCTivateAppInterfaces.ISalesOrderDetailLot.ExpirationDate
        Get
            If dp.GUIDINVLotSerial = "" Then
                Return Nothing
            Else
                Return LotSerialRecordWithException.ExpirationDate
            End If
        End Get
        Set(value As Object)
            LotSerialRecordWithException.ExpirationDate = value
        End Set
    End Property
    Private Sub ISalesOrderDetailLot_SetExpirationDate(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetailLot.SetExpirationDate
        ExpirationDate = Value
    End Sub

#Region "**********VIRTUAL MULTIPLE LOT/BIN CONTROL ASSIGNMENTS**********"
    Public Property GUIDInvoiceDetail() As String
        Get
            Return dp.GUIDInvoiceDetail
        End Get
        Set(ByVal Value As String)
            dp.GUIDInvoiceDetail = Value
        End Set
    End Property

    Public Property Location() As String
        Get
            ' With multiple bins, the location is this row's own value, and Nothing reads as "".
            ' Without them, it is the lot record's location.
            If m_bMultipleBinLocations Then
                Return "" & dp.Location
            Else
                If dp.GUIDINVLotSerial = "" Then
                    Return ""
                End If
                Return LotSerialRecordWithException.Location
            End If
        End Get
        Set(ByVal Value As String)
            dp.Location = IIf(Value = "", Nothing, Value)
            If m_bMultipleBinLocations Then
                ' With multiple bins, the name is resolved to a location GUID within the detail
                ' line's warehouse, and the name is stored on the row.
                dp.GUIDWHLocation = "" & DBGUIDToString(Warehouse.GetGUIDWHLocation(pSalesOrderDetail.SalesOrder.Session, StringToDBGUID(pSalesOrderDetail.GUIDWarehouse), Value, True))
                dp.Location = Value
            Else
                LotSerialRecordWithException.Location = Value
            End If
        End Set
    End Property

    Public Property GUIDWHLocation() As String
        Get
            Return dp.GUIDWHLocation
        End Get
        Set(ByVal Value As String)
            ' Only valid with multiple bins; otherwise location belongs to the lot record.
            If Not m_bMultipleBinLocations Then Throw New ACCTivateException("Cannot set GUIDWHLocation if multiple location control configuration option is turned off.")
            dp.GUIDWHLocation = Value
            Dim oRow As DataRow = Warehouse.GetWHLocationDataRow( _
              pSalesOrderDetail.SalesOrder.Session, StringToDBGUID(Value))
            ' The displayed location name follows the GUID: it is the location row's Description,
            ' or "" when the GUID matches no location.
            If oRow Is Nothing Then
                dp.Location = ""
            Else
                dp.Location = "" & oRow("Description")
            End If
        End Set
    End Property

    Public Property LotNumber() As String
        Get
            ' Unlike the other lot attributes, a missing record reads as "" and does not throw.
            If dp.GUIDINVLotSerial = "" Then
                Return ""
            End If
            Dim oRow As InventoryLotSerial = pSalesOrderDetail.SalesOrder.INVLotSerials. _
             FindByGUIDINVLotSerial(dp.GUIDINVLotSerial)
            If oRow Is Nothing Then Return ""
            Return oRow.Number
        End Get
        Set(ByVal Value As String)
            If Value = "" Then
                dp.GUIDINVLotSerial = ""
            Else
                ' A number is resolved to a record for this row's product, and only that record's
                ' GUID is kept on the row.
                dp.GUIDINVLotSerial = pSalesOrderDetail.SalesOrder.INVLotSerials. _
                 FindByNumber(dp.GUIDProduct, Value, True, True).GUIDINVLotSerial
            End If
        End Set
    End Property

    Public Property GUIDOrderDetail() As String
        Get
            Return dp.GUIDOrderDetail
        End Get
        Set(ByVal Value As String)
            dp.GUIDOrderDetail = Value
        End Set
    End Property

    Public Property GUIDProduct() As String
        Get
            Return dp.GUIDProduct
        End Get
        Set(ByVal Value As String)
            dp.GUIDProduct = Value
        End Set
    End Property

    Public Property Quantity() As Decimal
        Get
            Return dp.Quantity
        End Get
        Set(ByVal Value As Decimal)
            dp.Quantity = Value
        End Set
    End Property

    Public Property Reference() As String
        Get
            If dp.GUIDINVLotSerial = "" Then
                Return ""
            End If
            Return LotSerialRecordWithException.Reference
        End Get
        Set(ByVal Value As String)
            LotSerialRecordWithException.Reference = Value
        End Set
    End Property

    Public Property Specification() As String
        Get
            If dp.GUIDINVLotSerial = "" Then
                Return ""
            End If
            Return LotSerialRecordWithException.Specification
        End Get
        Set(ByVal Value As String)
            LotSerialRecordWithException.Specification = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Backing row that owns every stored value; lot attributes are reached through its
    ''' GUIDINVLotSerial.
    ''' </summary>
    Private dp As tbOrderDetailLotDataRow
    Private pSalesOrderDetail As SalesOrderDetail

    Public Shadows ReadOnly Property GUIDOrderDetailLot() As String
        Get
            Return dp.GUIDOrderDetailLot
        End Get
    End Property

    ''' <summary>
    ''' Weight and Length are stored on this row itself, not on the lot record.
    ''' </summary>
    Public Property Weight As Object Implements ACCTivateAppInterfaces.ISalesOrderDetailLot.Weight
        Get
            Return dp.Weight
        End Get
        Set(value As Object)
            dp.Weight = value
        End Set
    End Property

    Private Sub ISalesOrderDetailLot_SetWeight(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetailLot.SetWeight
        Weight = Value
    End Sub

    Public Property Length As Object Implements ACCTivateAppInterfaces.ISalesOrderDetailLot.Length
        Get
            Return dp.Length
        End Get
        Set(value As Object)
            dp.Length = value
        End Set
    End Property

    Private Sub ISalesOrderDetailLot_SetLength(Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetailLot.SetLength
        Length = Value
    End Sub

    ''' <summary>
    ''' Log and session are shared with the owning sales order.
    ''' </summary>
    Private Shadows ReadOnly Property Log() As DataExchange.Log Implements IBusinessLogicObject.Log
        Get
            Return pSalesOrderDetail.SalesOrder.Log
        End Get
    End Property

    Public Shadows ReadOnly Property Session() As Session Implements IBusinessLogicObject.Session
        Get
            Return pSalesOrderDetail.SalesOrder.Session
        End Get
    End Property

    ''' <summary>
    ''' Set once in each constructor; it decides whether location reads and writes go to this row or
    ''' to the lot record.
    ''' </summary>
    Private m_bMultipleBinLocations As Boolean


End Class
End Namespace
