Imports System.ComponentModel
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents

    ''' <summary>
    ''' One line of a picklist (a tbPicklistDetail row) with its lots. The order, order line and
    ''' product values are read from the picklist's Order, OrderDetail and Product tables.
    ''' </summary>
    Public Class PicklistDetail
        Implements IPicklistDetail, INotifyPropertyChanged

        Protected Friend m_Parent As Picklist
        ''' <summary>
        ''' Every row-value property reads and writes through this wrapper, so a change made here
        ''' shows up in the row that later update statements are built from.
        ''' </summary>
        Protected Friend m_DataRow As tbPicklistDetailDataRow
        ''' <summary>
        ''' Holds only the lots that are not marked as deleted; the constructor keeps deleted lots
        ''' in its MarkedForDeletion list instead.
        ''' </summary>
        Private m_Lots As PicklistDetailLots

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' LotView must be sorted on the lot table's GUIDPicklistDetail column, because FindRows
        ''' searches by the view's sort key; the line's string GUID is converted with Common.ToGuid
        ''' so that it matches that key.
        ''' </summary>
        Friend Sub New(ByVal Parent As Picklist, ByVal Row As DataRow, ByVal LotView As DataView)
            m_Parent = Parent
            m_DataRow = New tbPicklistDetailDataRow(Row)
            m_Lots = New PicklistDetailLots(Me)
            For Each LotRow As DataRowView In LotView.FindRows(Common.ToGuid(m_DataRow.GUIDPicklistDetail))
                Dim Lot As New PicklistDetailLot(Me, LotRow.Row)
                ' A lot row already marked as deleted is kept out of the visible lot list but is
                ' still held by the collection, so it is not lost while the picklist is open.
                If Lot.MarkedAsDeleted Then m_Lots.MarkedForDeletion.Add(Lot) Else m_Lots.Add(Lot)
            Next
        End Sub

        Public ReadOnly Property Parent() As Picklist
            Get
                Return m_Parent
            End Get
        End Property
        ''' <summary>
        ''' Delegates to the owning picklist; a line has no session of its own.
        ''' </summary>
        Public ReadOnly Property Session() As Session
            Get
                Return m_Parent.Session
            End Get
        End Property
        Public ReadOnly Property DataRow() As tbPicklistDetailDataRow
            Get
                Return m_DataRow
            End Get
        End Property
        Public ReadOnly Property Lots() As PicklistDetailLots
            Get
                Return m_Lots
            End Get
        End Property
        Public ReadOnly Property InDatabase() As Boolean
            Get
                Return m_DataRow.InDatabase
            End Get
        End Property
        Public ReadOnly Property MarkedAsDeleted() As Boolean
            Get
                Return m_DataRow.MarkedAsDeleted
            End Get
        End Property

#Region " Row values "
        Public ReadOnly Property GUIDPicklistDetail() As String
            Get
                Return m_DataRow.GUIDPicklistDetail
            End Get
        End Property
        Public ReadOnly Property GUIDOrder() As String
            Get
                Return m_DataRow.GUIDOrder
            End Get
        End Property
        Public ReadOnly Property GUIDOrderDetail() As String
            Get
                Return m_DataRow.GUIDOrderDetail
            End Get
        End Property
        Public Property GUIDWHLocation() As String
            Get
                Return m_DataRow.GUIDWHLocation
            End Get
            Set(ByVal Value As String)
                m_DataRow.GUIDWHLocation = Value
                ' Changing a line's location clears the picklist's missing-locations flag, so the
                ' picklist does not go on reporting the earlier state.
                m_Parent.ClearMissingLocationsFlag()
            End Set
        End Property
        Public Property Location() As String
            Get
                ' Translates the stored GUID into its location text through the picklist's lookup,
                ' so the text is never stored on the line itself.
                Return m_Parent.GetWHLocation(GUIDWHLocation)
            End Get
            Set(ByVal Value As String)
                ' Goes through the GUIDWHLocation setter rather than the row, so setting the
                ' location by text also clears the picklist's missing-locations flag.
                GUIDWHLocation = m_Parent.GetGUIDWHLocation(Value)
            End Set
        End Property
        Public ReadOnly Property Sequence() As Integer?
            Get
                Return CType(m_DataRow.Sequence, Integer?)
            End Get
        End Property
        Public ReadOnly Property QtyToPick() As Decimal?
            Get
                Return CType(m_DataRow.QtyToPick, Decimal?)
            End Get
        End Property
        ''' <summary>
        ''' Of the line's quantity, weight and length values, only the picked ones have public
        ''' setters; Sequence, QtyToPick, Weight and Length change only through the Friend setters
        ''' below.
        ''' </summary>
        Public Property QtyPicked() As Decimal?
            Get
                Return CType(m_DataRow.QtyPicked, Decimal?)
            End Get
            Set(ByVal Value As Decimal?)
                m_DataRow.QtyPicked = Value
            End Set
        End Property
        Public ReadOnly Property Weight() As Decimal?
            Get
                Return CType(m_DataRow.Weight, Decimal?)
            End Get
        End Property
        Public Property WeightPicked() As Decimal?
            Get
                Return CType(m_DataRow.WeightPicked, Decimal?)
            End Get
            Set(ByVal Value As Decimal?)
                m_DataRow.WeightPicked = Value
            End Set
        End Property
        Public ReadOnly Property Length() As Decimal?
            Get
                Return CType(m_DataRow.Length, Decimal?)
            End Get
        End Property
        Public Property LengthPicked() As Decimal?
            Get
                Return CType(m_DataRow.LengthPicked, Decimal?)
            End Get
            Set(ByVal Value As Decimal?)
                m_DataRow.LengthPicked = Value
            End Set
        End Property

        ''' <summary>
        ''' These Friend setters write straight to the row and raise no PropertyChanged event and do
        ''' not touch the lots, so callers inside the assembly must keep the line and its lots
        ''' consistent themselves.
        ''' </summary>
        Friend Sub SetSequence(ByVal Value As Integer?)
            m_DataRow.Sequence = Value
        End Sub
        Friend Sub SetQtyToPick(ByVal Value As Decimal?)
            m_DataRow.QtyToPick = Value
        End Sub
        Friend Sub SetQtyPicked(ByVal Value As Decimal?)
            m_DataRow.QtyPicked = Value
        End Sub
        Friend Sub SetWeight(ByVal Value As Decimal?)
            m_DataRow.Weight = Value
        End Sub
        Friend Sub SetWeightPicked(ByVal Value As Decimal?)
            m_DataRow.WeightPicked = Value
        End Sub
        Friend Sub SetLength(ByVal Value As Decimal?)
            m_DataRow.Length = Value
        End Sub
        Friend Sub SetLengthPicked(ByVal Value As Decimal?)
            m_DataRow.LengthPicked = Value
        End Sub
#End Region

#Region " Order and product values "
        ''' <summary>
        ''' Looked up through the picklist on every read and never cached here, so it always
        ''' reflects the picklist's current OrderDetail table.
        ''' </summary>
        Private ReadOnly Property OrderDetailRow() As DataRow
            Get
                Return m_Parent.GetOrderDetailRow(Common.ToGuid(GUIDOrderDetail))
            End Get
        End Property
        Private ReadOnly Property ProductRow() As DataRow
            Get
                ' When the order line has no product, this returns Nothing rather than looking it
                ' up; the product-based properties below then fall back to "" or False.
                Return If(GUIDProduct = "", Nothing, m_Parent.GetProductRow(Common.ToGuid(GUIDProduct)))
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing for a missing row or a missing column as well as for a null value, so
        ''' callers can treat all three the same and never hit a missing-column exception.
        ''' </summary>
        Private Shared Function RowValue(ByVal Row As DataRow, ByVal ColumnName As String) As Object
            If Row Is Nothing OrElse Not Row.Table.Columns.Contains(ColumnName) Then Return Nothing
            Return Common.NothingIfNull(Row(ColumnName))
        End Function

        ''' <summary>
        ''' Returns DefaultValue when the order row, the column or its value is missing; otherwise
        ''' CType converts the value, which throws if it cannot become T. For example,
        ''' GetOrderValue("OrderNumber", "") yields "" when the order is not loaded.
        ''' </summary>
        Public Function GetOrderValue(Of T)(ByVal ColumnName As String, ByVal DefaultValue As T) As T
            Dim Value As Object = RowValue(m_Parent.GetOrderRow(Common.ToGuid(GUIDOrder)), ColumnName)
            Return If(Value Is Nothing, DefaultValue, CType(Value, T))
        End Function
        Public ReadOnly Property OrderNumber() As String
            Get
                Return GetOrderValue("OrderNumber", "")
            End Get
        End Property
        Public ReadOnly Property OrderLineNumber() As String
            Get
                ' Appending "" turns Nothing into an empty string and any other value into its
                ' text, so these string properties never return Nothing.
                Return RowValue(OrderDetailRow, "LineNumber") & ""
            End Get
        End Property
        Public ReadOnly Property GUIDProduct() As String
            Get
                ' The product GUID comes from the order line rather than the picklist line, in the
                ' string form that ProductRow, GetProductPicture and the lot-number lookup pass
                ' on.
                Return "" & Common.ToAdodbGuid(RowValue(OrderDetailRow, "GUIDProduct"))
            End Get
        End Property
        Public ReadOnly Property ProductID() As String
            Get
                Return RowValue(ProductRow, "ProductID") & ""
            End Get
        End Property
        Public ReadOnly Property Description() As String
            Get
                Return RowValue(OrderDetailRow, "Description") & ""
            End Get
        End Property
        Public ReadOnly Property Unit() As String
            Get
                Return RowValue(OrderDetailRow, "Unit") & ""
            End Get
        End Property
        Public ReadOnly Property UPC() As String
            Get
                Return RowValue(ProductRow, "UPC") & ""
            End Get
        End Property
        Public ReadOnly Property InventoryControlType() As String
            Get
                Return RowValue(ProductRow, "InventoryControlType") & ""
            End Get
        End Property
        Public ReadOnly Property HasPicture() As Boolean
            Get
                ' If() substitutes False when the value is missing, so CBool never receives
                ' Nothing; the same pattern serves VariableWeight and VariableLength.
                Return CBool(If(RowValue(ProductRow, "HasPicture"), False))
            End Get
        End Property
        Public ReadOnly Property VariableWeight() As Boolean
            Get
                Return CBool(If(RowValue(ProductRow, "VariableWeight"), False))
            End Get
        End Property
        Public ReadOnly Property VariableLength() As Boolean
            Get
                Return CBool(If(RowValue(ProductRow, "VariableLength"), False))
            End Get
        End Property
        ''' <summary>Priced per weight unit (the order line's price unit factor type W).</summary>
        Public ReadOnly Property PricedByWeight() As Boolean
            Get
                ' A missing order line or factor type compares as "" and gives False, as it does
                ' in PricedByLength.
                Return RowValue(OrderDetailRow, "PriceUnitFactorType") & "" = "W"
            End Get
        End Property
        ''' <summary>Priced per length unit (the order line's price unit factor type L).</summary>
        Public ReadOnly Property PricedByLength() As Boolean
            Get
                Return RowValue(OrderDetailRow, "PriceUnitFactorType") & "" = "L"
            End Get
        End Property
        ''' <summary>The actual weight or length is caught at picking.</summary>
        Public ReadOnly Property IsCatchweight() As Boolean
            Get
                ' Depends only on the product's flags, not on how the order line is priced; a
                ' weight-priced line whose product is not variable-weight is not catchweight.
                Return VariableWeight OrElse VariableLength
            End Get
        End Property
        ''' <summary>Lot (L, #) and serial (N) products are picked by number.</summary>
        Public ReadOnly Property IsNumbered() As Boolean
            Get
                ' IsSerial is a subset of this: a serial product ("N") is also numbered, while lot
                ' products ("L", "#") are numbered but not serial.
                Return Common.IsIn(InventoryControlType, "L", "#", "N")
            End Get
        End Property
        Public ReadOnly Property IsSerial() As Boolean
            Get
                Return InventoryControlType = "N"
            End Get
        End Property

        ''' <summary>
        ''' The caller supplies the connection, which must already be open for ExecuteScalar to run.
        ''' </summary>
        Public Function GetProductPicture(ByVal CN As SqlConnection) As Image
            Using Cmd As New SqlCommand("SELECT ProductPicture FROM tbProduct WHERE GUIDProduct = @GUIDProduct", CN)
                Cmd.Parameters.AddWithValue("@GUIDProduct", Common.ToGuid(GUIDProduct))
                ' TryCast yields Nothing when no row is found or the column is null, and the
                ' method then returns Nothing instead of an image.
                Dim Bytes = TryCast(Cmd.ExecuteScalar(), Byte())
                If Bytes Is Nothing Then Return Nothing
                ' The MemoryStream is not disposed here, because an Image created from a stream
                ' needs that stream for as long as the image is used.
                Return Image.FromStream(New IO.MemoryStream(Bytes))
            End Using
        End Function
#End Region

#Region " Totals for the order line "
        ''' <summary>
        ''' Sums over every line in the picklist that shares this order line, this one included,
        ''' treating a null quantity as zero. For example, a line split into 6 and 4 gives 10 on
        ''' both lines.
        ''' </summary>
        Public ReadOnly Property QtyToPickForOrderDetail() As Decimal
            Get
                Dim Total As Decimal
                For Each Detail In m_Parent.Details.GetByGUIDOrderDetail(GUIDOrderDetail)
                    Total += Detail.QtyToPick.GetValueOrDefault()
                Next
                Return Total
            End Get
        End Property
        ''' <summary>
        ''' Uses the same grouping as QtyToPickForOrderDetail, so comparing the two totals shows how
        ''' much of the whole order line is still to pick.
        ''' </summary>
        Public ReadOnly Property QtyPickedForOrderDetail() As Decimal
            Get
                Dim Total As Decimal
                For Each Detail In m_Parent.Details.GetByGUIDOrderDetail(GUIDOrderDetail)
                    Total += Detail.QtyPicked.GetValueOrDefault()
                Next
                Return Total
            End Get
        End Property
#End Region

        ''' <summary>
        ''' The shipments made from this line (its rows in the picklist's ShipmentPicklistDetail
        ''' table).
        ''' </summary>
        Public Function GetShipments() As tbShipmentDataRow()
            Dim Result As New List(Of tbShipmentDataRow)
            ' The picklist may not have this view; in that case the result is an empty array
            ' rather than Nothing.
            Dim View As DataView = m_Parent.ShipmentPicklistDetailByGUIDPicklistDetail
            If View IsNot Nothing Then
                For Each Row As DataRowView In View.FindRows(Common.ToGuid(GUIDPicklistDetail))
                    ' Each wrapper is built over the ShipmentPicklistDetail row itself, not over a
                    ' row from a shipment table.
                    Result.Add(New tbShipmentDataRow(Row.Row))
                Next
            End If
            Return Result.ToArray()
        End Function
        ''' <summary>A line already shipped from stays.</summary>
        Public ReadOnly Property DeletionAllowed() As Boolean
            Get
                ' Runs the shipment lookup again on every read; SplittingAllowed calls it as well.
                Return GetShipments().Length = 0
            End Get
        End Property
        ''' <summary>A line can be split while part of its quantity is still to pick.</summary>
        Public ReadOnly Property SplittingAllowed() As Boolean
            Get
                ' Example: QtyToPick 10 with 4 picked allows a split, while 10 picked does not.
                ' When both values are null the check is 0 < 0, so no split is allowed.
                Return DeletionAllowed AndAlso QtyPicked.GetValueOrDefault() < QtyToPick.GetValueOrDefault()
            End Get
        End Property
        Public Function Split() As PicklistDetail
            ' The picklist creates and places the new line; this method only hands itself over.
            Return m_Parent.Split(Me)
        End Function

        Public Function CreateLot() As PicklistDetailLot
            ' The row is created from, and added to, the picklist's shared lot table, so the new
            ' lot lives alongside the lots of every other line.
            Dim Row As New tbPicklistDetailLotDataRow(m_Parent.LotTable.NewRow())
            ' The new lot gets its own GUID and copies the line's keys, which the constructor's
            ' FindRows and GetByGUIDPicklistDetailLot match on. Its quantities and lot number are
            ' left unset for the caller to fill.
            Row.GUIDPicklistDetailLot = Common.GetGUID()
            Row.GUIDPicklistDetail = GUIDPicklistDetail
            Row.GUIDPicklist = m_Parent.GUIDPicklist
            Row.GUIDOrder = GUIDOrder
            Row.GUIDOrderDetail = GUIDOrderDetail
            m_Parent.LotTable.Rows.Add(Row.DataRow)
            Dim Lot As New PicklistDetailLot(Me, Row.DataRow)
            m_Lots.Add(Lot)
            Return Lot
        End Function

        ''' <summary>
        ''' Removes the line and renumbers the rest; a picklist order keeps its row even when its
        ''' last line goes.
        ''' </summary>
        Public Sub Delete()
            ' Removes first and renumbers afterwards, so the renumbering no longer counts this
            ' line.
            DeleteInternal()
            m_Parent.Details.Renumber()
        End Sub
        ''' <summary>
        ''' Removes the line without renumbering, leaving the remaining lines' Sequence values as
        ''' they are; a caller that uses this takes on the renumbering.
        ''' </summary>
        Friend Sub DeleteInternal()
            m_Parent.Details.Remove(Me)
        End Sub

        Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
            ' The line's own statement goes first, followed by one from each of its lots through
            ' the lot collection.
            Statements.Add(m_DataRow.GenerateUpdateStatement(False))
            m_Lots.GenerateUpdateStatements(Statements)
        End Sub
        Public Sub AcceptChanges()
            ' Commits the line's row first and then its lots', mirroring the order of
            ' GenerateUpdateStatements.
            m_DataRow.AcceptChanges()
            m_Lots.AcceptChanges()
        End Sub

        ''' <summary>
        ''' Friend so that the picklist can raise a change notification on this line's behalf.
        ''' </summary>
        Friend Sub RaisePropertyChangedEvent(ByVal e As PropertyChangedEventArgs)
            RaiseEvent PropertyChanged(Me, e)
        End Sub
        Friend Sub RaiseLotPropertyChangedEvent(ByVal GUIDPicklistDetailLot As Guid, ByVal e As PropertyChangedEventArgs)
            ' The GUID arrives as a Guid and is converted to the string form the lot collection
            ' searches on; if no lot matches, the notification is dropped without an error.
            Dim Lot = m_Lots.GetByGUIDPicklistDetailLot(Common.ToStringGuid(GUIDPicklistDetailLot))
            If Lot IsNot Nothing Then Lot.RaisePropertyChangedEvent(e)
        End Sub
    End Class

    ''' <summary>
    ''' One lot or serial number picked for a picklist line (a tbPicklistDetailLot row).
    ''' </summary>
    Public Class PicklistDetailLot
        Implements IPicklistDetailLot, INotifyPropertyChanged

        ''' <summary>
        ''' The lot's line, through which it reaches the picklist's lot and serial numbers
        ''' (m_Parent.Parent) and the product GUID.
        ''' </summary>
        Protected Friend m_Parent As PicklistDetail
        Protected Friend m_DataRow As tbPicklistDetailLotDataRow

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Delete only raises this event; removing the lot from its collection or table is left to
        ''' whatever handles the event.
        ''' </summary>
        Public Event Deleted(ByVal Item As PicklistDetailLot)

        Friend Sub New(ByVal Parent As PicklistDetail, ByVal Row As DataRow)
            m_Parent = Parent
            m_DataRow = New tbPicklistDetailLotDataRow(Row)
        End Sub

        Public ReadOnly Property GUIDPicklistDetailLot() As String
            Get
                Return m_DataRow.GUIDPicklistDetailLot
            End Get
        End Property
        Public Property GUIDINVLotSerial() As String
            Get
                Return m_DataRow.GUIDINVLotSerial
            End Get
            Set(ByVal Value As String)
                m_DataRow.GUIDINVLotSerial = Value
            End Set
        End Property
        ''' <summary>The lot or serial number; setting it finds the product's number, or adds it.</summary>
        Public Property LotNumber() As String
            Get
                ' Returns "" when the lot has no GUIDINVLotSerial or the GUID is not among the
                ' picklist's numbers.
                Dim LotSerial = m_Parent.Parent.m_INVLotSerials.FindByGUIDINVLotSerial(GUIDINVLotSerial)
                Return If(LotSerial Is Nothing, "", LotSerial.Number)
            End Get
            Set(ByVal Value As String)
                ' The search is limited to the line's product, so the same number under another
                ' product is not matched. When nothing comes back, the GUID is set to "" and the
                ' lot loses its number.
                Dim LotSerial = m_Parent.Parent.m_INVLotSerials.FindByNumber(m_Parent.GUIDProduct, Value, True, True)
                GUIDINVLotSerial = If(LotSerial Is Nothing, "", LotSerial.GUIDINVLotSerial)
            End Set
        End Property
        Public Property QtyToPick() As Decimal?
            Get
                Return CType(m_DataRow.QtyToPick, Decimal?)
            End Get
            Set(ByVal Value As Decimal?)
                m_DataRow.QtyToPick = Value
            End Set
        End Property
        Public Property QtyPicked() As Decimal?
            Get
                Return CType(m_DataRow.QtyPicked, Decimal?)
            End Get
            Set(ByVal Value As Decimal?)
                m_DataRow.QtyPicked = Value
            End Set
        End Property
        Public Property WeightPicked() As Decimal?
            Get
                Return CType(m_DataRow.WeightPicked, Decimal?)
            End Get
            Set(ByVal Value As Decimal?)
                m_DataRow.WeightPicked = Value
            End Set
        End Property
        Public Property LengthPicked() As Decimal?
            Get
                Return CType(m_DataRow.LengthPicked, Decimal?)
            End Get
            Set(ByVal Value As Decimal?)
                m_DataRow.LengthPicked = Value
            End Set
        End Property
        ''' <summary>The quantity picked now less the quantity stored, for the lot's availability.</summary>
        Public ReadOnly Property QtyPickedAdjustment() As Decimal
            Get
                Dim Row As DataRow = m_DataRow.DataRow
                ' HasVersion guards the read, because asking a newly added row for its Original
                ' version would throw.
                Dim Stored As Decimal = If(Row.HasVersion(DataRowVersion.Original), Common.CDec2(Row("QtyPicked", DataRowVersion.Original), 0D), 0D)
                Return If(MarkedAsDeleted, 0D, QtyPicked.GetValueOrDefault()) - Stored
            End Get
        End Property
        Public ReadOnly Property InDatabase() As Boolean
            Get
                Return m_DataRow.InDatabase
            End Get
        End Property
        Public ReadOnly Property MarkedAsDeleted() As Boolean
            Get
                Return m_DataRow.MarkedAsDeleted
            End Get
        End Property

        Public Sub Delete()
            ' The lot removes nothing itself; without a handler attached to Deleted, calling
            ' Delete has no effect.
            RaiseEvent Deleted(Me)
        End Sub
        Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
            ' Only the lot's own row is added here; the owning line's statement is added by
            ' PicklistDetail.GenerateUpdateStatements.
            Statements.Add(m_DataRow.GenerateUpdateStatement(False))
        End Sub
        Public Sub AcceptChanges()
            m_DataRow.AcceptChanges()
        End Sub
        Friend Sub RaisePropertyChangedEvent(ByVal e As PropertyChangedEventArgs)
            ' Friend so that PicklistDetail.RaiseLotPropertyChangedEvent can forward a
            ' notification to this lot.
            RaiseEvent PropertyChanged(Me, e)
        End Sub
    End Class
End Namespace
