' Turns the rows of a ShipmentDataSet into a read-only object tree: a Shipments list holds
' Shipment objects, and each Shipment builds its ShipmentOrders and ShipmentPacks as soon as it is
' created. Each ShipmentOrder in turn builds its ShipmentOrderDetails, and ShipmentItems can be
' built for a ShipmentPack. No child loads its own data. Each child collection finds its rows by
' calling FindDataRows on a lookup of the dataset, keyed by the parent's GUID. That GUID is
' exposed as a string, so it is turned back into a Guid for the lookup. In every collection, rows
' flagged MarkedAsDeleted are still wrapped, but they go into the inherited m_MarkedForDeletion
' instead of the visible list.
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.Documents
    ''' <summary>
    ''' A list of Shipment objects made from every row of one dataset's ShipmentTable, so all of
    ''' them share that single ShipmentDataSet.
    ''' </summary>
    Public Class Shipments
        Inherits OurObservableBindingList(Of Shipment)

        ''' <summary>
        ''' Loads one ShipmentDataSet for the whole GUID array and hands it to the dataset
        ''' constructor, so the shipments and all their children read from one shared set of tables.
        ''' </summary>
        Public Sub New(Session As Session, GUIDShipment As Guid())
            Me.New(New ShipmentDataSet(Session, GUIDShipment))
        End Sub

        Public Sub New(Data As ShipmentDataSet)
            ' Each row is wrapped whether deleted or not. A row flagged MarkedAsDeleted is kept in
            ' m_MarkedForDeletion instead of being added, so bound views don't show it while the
            ' object is still held. For example, three rows with one flagged give a list of two
            ' and one held apart.
            For Each ParentRow As DataRow In Data.ShipmentTable.Rows
                Dim ParentObject As New Shipment(Data, ParentRow)
                If ParentRow.MarkedAsDeleted Then
                    m_MarkedForDeletion.Add(ParentObject)
                Else
                    Me.Add(ParentObject)
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Wraps one shipment row together with the dataset it came from. The dataset is what the child
    ''' collections search for their own rows.
    ''' </summary>
    Public Class Shipment
        ''' <summary>
        ''' Shared with every child object, which reaches it through Data instead of holding its own
        ''' copy of the reference.
        ''' </summary>
        Private m_Data As ShipmentDataSet
        Private m_Row As tbShipmentDataRow
        ''' <summary>
        ''' Built once in Init and never rebuilt here, so rows added to the dataset later don't show
        ''' up in these collections.
        ''' </summary>
        Private m_ShipmentOrders As ShipmentOrders
        Private m_ShipmentPacks As ShipmentPacks

        ''' <summary>
        ''' Loads a dataset for one GUID and throws ACCTivateException when no row comes back. Use
        ''' Load instead when a missing shipment is an expected case.
        ''' </summary>
        Public Sub New(Session As Session, GUIDShipment As Guid)
            Dim Shipment As New ShipmentDataSet(Session, GUIDShipment)
            If Shipment.ShipmentTable.Rows.Count = 0 Then Throw New ACCTivateException("Cannot find shipment in database")
            ' Only the first row is wrapped; any further rows in the table are left unwrapped.
            Me.Init(Shipment, New tbShipmentDataRow(Shipment.ShipmentTable.Rows(0)))
        End Sub

        ''' <summary>
        ''' Does the same lookup as the Session constructor but returns Nothing instead of throwing
        ''' when the shipment is not found, so callers must check the result.
        ''' </summary>
        Public Shared Function Load(Session As Session, GUIDShipment As Guid) As Shipment
            Dim ShipmentData As New ShipmentDataSet(Session, GUIDShipment)
            If ShipmentData.ShipmentTable.Rows.Count > 0 Then
                Return New Shipment(ShipmentData, ShipmentData.ShipmentTable.Rows(0))
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Accepts a plain DataRow, as the Shipments list does, and wraps it in the typed row
        ''' before initialising.
        ''' </summary>
        Public Sub New(Data As ShipmentDataSet, Row As DataRow)
            Me.Init(Data, New tbShipmentDataRow(Row))
        End Sub

        Public Sub New(Data As ShipmentDataSet, Row As tbShipmentDataRow)
            Me.Init(Data, Row)
        End Sub

        ''' <summary>
        ''' The order of steps matters. m_Data and m_Row must be set before the child collections
        ''' are built, because their constructors call back into Data and GUIDShipment on this
        ''' object. Building the children first would find no dataset and no row to read.
        ''' </summary>
        Protected Sub Init(Data As ShipmentDataSet, Row As tbShipmentDataRow)
            m_Data = Data : m_Row = Row

            ' Building ShipmentOrders also builds every ShipmentOrderDetails underneath it, so
            ' creating a Shipment loads the whole order branch at once.
            m_ShipmentOrders = New ShipmentOrders(Me)
            m_ShipmentPacks = New ShipmentPacks(Me)
        End Sub

        ''' <summary>
        ''' This is the path by which children and grandchildren reach the shared dataset's lookups.
        ''' </summary>
        Public ReadOnly Property Data() As ShipmentDataSet
            Get
                Return m_Data
            End Get
        End Property

        ''' <summary>
        ''' Reads the raw column as a Guid and formats it with Common.ToStringGuid. The child
        ''' collections convert this string back with Common.ToGuid to run their lookups, so the two
        ''' conversions are a round trip that the lookups depend on.
        ''' </summary>
        Public ReadOnly Property GUIDShipment() As String
            Get
                Return Common.ToStringGuid(m_Row.DataRow.Value(Of Guid)("GUIDShipment"))
            End Get
        End Property
        ''' <summary>
        ''' Every property from here down returns the matching member of m_Row and has no setter, so
        ''' this class offers no way to change a shipment.
        ''' </summary>
        Public ReadOnly Property ShipmentNumber() As String
            Get
                Return m_Row.ShipmentNumber
            End Get
        End Property
        Public ReadOnly Property ShipmentStatus() As String
            Get
                Return m_Row.ShipmentStatus
            End Get
        End Property
        ''' <summary>
        ''' Dates, numbers and amounts come back as nullable types, so an empty column shows up as
        ''' Nothing instead of a default value.
        ''' </summary>
        Public ReadOnly Property ShipmentDate() As Date?
            Get
                Return m_Row.ShipmentDate
            End Get
        End Property
        Public ReadOnly Property CreatedBy() As String
            Get
                Return m_Row.CreatedBy
            End Get
        End Property
        Public ReadOnly Property CreatedDate() As Date?
            Get
                Return m_Row.CreatedDate
            End Get
        End Property
        Public ReadOnly Property UpdatedBy() As String
            Get
                Return m_Row.UpdatedBy
            End Get
        End Property
        Public ReadOnly Property UpdatedDate() As Date?
            Get
                Return m_Row.UpdatedDate
            End Get
        End Property
        Public ReadOnly Property ReadyToPrint() As Boolean
            Get
                Return m_Row.ReadyToPrint
            End Get
        End Property
        Public ReadOnly Property Printed() As Boolean
            Get
                Return m_Row.Printed
            End Get
        End Property
        ''' <summary>
        ''' Exported856 and Exported856Date are separate columns, and this class does nothing to
        ''' keep them consistent.
        ''' </summary>
        Public ReadOnly Property Exported856() As Boolean
            Get
                Return m_Row.Exported856
            End Get
        End Property
        Public ReadOnly Property Exported856Date() As Date?
            Get
                Return m_Row.Exported856Date
            End Get
        End Property
        Public ReadOnly Property PackagingCode() As String
            Get
                Return m_Row.PackagingCode
            End Get
        End Property
        Public ReadOnly Property NumberOfPieces() As Integer?
            Get
                Return m_Row.NumberOfPieces
            End Get
        End Property
        Public ReadOnly Property GrossWeight() As Decimal?
            Get
                Return m_Row.GrossWeight
            End Get
        End Property
        Public ReadOnly Property GrossWeightUnit() As String
            Get
                Return m_Row.GrossWeightUnit
            End Get
        End Property
        Public ReadOnly Property Carrier() As String
            Get
                Return m_Row.Carrier
            End Get
        End Property
        Public ReadOnly Property CarrierReference() As String
            Get
                Return m_Row.CarrierReference
            End Get
        End Property
        Public ReadOnly Property TransportationType() As String
            Get
                Return m_Row.TransportationType
            End Get
        End Property
        Public ReadOnly Property Routing() As String
            Get
                Return m_Row.Routing
            End Get
        End Property
        Public ReadOnly Property BillOfLading() As String
            Get
                Return m_Row.BillOfLading
            End Get
        End Property
        Public ReadOnly Property ShipToAttn() As String
            Get
                Return m_Row.ShipToAttn
            End Get
        End Property
        Public ReadOnly Property ShipToAddress1() As String
            Get
                Return m_Row.ShipToAddress1
            End Get
        End Property
        Public ReadOnly Property ShipToAddress2() As String
            Get
                Return m_Row.ShipToAddress2
            End Get
        End Property
        Public ReadOnly Property ShipToAddress3() As String
            Get
                Return m_Row.ShipToAddress3
            End Get
        End Property
        Public ReadOnly Property ShipToAddress4() As String
            Get
                Return m_Row.ShipToAddress4
            End Get
        End Property
        Public ReadOnly Property ShipToCity() As String
            Get
                Return m_Row.ShipToCity
            End Get
        End Property
        Public ReadOnly Property ShipToState() As String
            Get
                Return m_Row.ShipToState
            End Get
        End Property
        Public ReadOnly Property ShipToZip() As String
            Get
                Return m_Row.ShipToZip
            End Get
        End Property
        Public ReadOnly Property ShipToCountry() As String
            Get
                Return m_Row.ShipToCountry
            End Get
        End Property
        Public ReadOnly Property ShipToLocation() As String
            Get
                Return m_Row.ShipToLocation
            End Get
        End Property
        Public ReadOnly Property CarrierService() As String
            Get
                Return m_Row.CarrierService
            End Get
        End Property
        Public ReadOnly Property ContactName() As String
            Get
                Return m_Row.ContactName
            End Get
        End Property
        Public ReadOnly Property ContactPhoneNumber() As String
            Get
                Return m_Row.ContactPhoneNumber
            End Get
        End Property
        Public ReadOnly Property CODAmount() As Decimal?
            Get
                Return m_Row.CODAmount
            End Get
        End Property
        Public ReadOnly Property DeclaredValue() As Decimal?
            Get
                Return m_Row.DeclaredValue
            End Get
        End Property
        Public ReadOnly Property ShippingCharge() As Decimal?
            Get
                Return m_Row.ShippingCharge
            End Get
        End Property
        Public ReadOnly Property HandlingCharge() As Decimal?
            Get
                Return m_Row.HandlingCharge
            End Get
        End Property
        Public ReadOnly Property FreightCollect() As Boolean
            Get
                Return m_Row.FreightCollect
            End Get
        End Property
        Public ReadOnly Property Insured() As Boolean
            Get
                Return m_Row.Insured
            End Get
        End Property
        ''' <summary>
        ''' Unlike GUIDShipment, this comes straight from the typed row as a string, with no Guid
        ''' conversion.
        ''' </summary>
        Public ReadOnly Property GUIDInvoice() As String
            Get
                Return m_Row.GUIDInvoice
            End Get
        End Property
        Public ReadOnly Property ScheduledDeliveryDate() As Date?
            Get
                Return m_Row.ScheduledDeliveryDate
            End Get
        End Property
        Public ReadOnly Property GUIDPartner() As String
            Get
                Return m_Row.GUIDPartner
            End Get
        End Property
        Public ReadOnly Property WarehouseShipmentNumber() As String
            Get
                Return m_Row.WarehouseShipmentNumber
            End Get
        End Property
        Public ReadOnly Property WebShipmentID() As String
            Get
                Return m_Row.WebShipmentID
            End Get
        End Property
        Public ReadOnly Property WebSyncDate() As Date?
            Get
                Return m_Row.WebSyncDate
            End Get
        End Property
    End Class


    ''' <summary>
    ''' The orders of one shipment, found through the dataset's ShipmentOrderByGUIDShipment lookup
    ''' on the parent's GUID.
    ''' </summary>
    Public Class ShipmentOrders
        Inherits OurObservableBindingList(Of ShipmentOrder)

        Public Sub New(Parent As Shipment)
            ' The parent's string GUID is parsed back into a Guid for the lookup. The parent must
            ' already be fully initialised, which Init ensures by setting its row before building
            ' this collection.
            Dim Rows = Parent.Data.ShipmentOrderByGUIDShipment.FindDataRows(Common.ToGuid(Parent.GUIDShipment))

            ' The deleted-row split works the same way as in Shipments: flagged rows go to
            ' m_MarkedForDeletion, all others to the list.
            For Each ChildRow In Rows
                Dim ChildObject = New ShipmentOrder(Parent, ChildRow)
                If ChildRow.MarkedAsDeleted Then
                    m_MarkedForDeletion.Add(ChildObject)
                Else
                    Me.Add(ChildObject)
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Links a shipment to an order through one row. It also owns the detail lines found for that
    ''' row.
    ''' </summary>
    Public Class ShipmentOrder

        Private m_Parent As Shipment
        Private m_Row As tbShipmentOrderDataRow
        Private m_ShipmentOrderDetails As ShipmentOrderDetails

        Public Sub New(Parent As Shipment, Row As DataRow)
            Me.New(Parent, New tbShipmentOrderDataRow(Row))
        End Sub

        ''' <summary>
        ''' Both fields are set before ShipmentOrderDetails is built, because that constructor reads
        ''' Parent.Parent.Data and Parent.GUIDShipmentOrder on this object.
        ''' </summary>
        Public Sub New(Parent As Shipment, Row As tbShipmentOrderDataRow)

            m_Parent = Parent : m_Row = Row

            m_ShipmentOrderDetails = New ShipmentOrderDetails(Me)
        End Sub

        ''' <summary>
        ''' The detail collection uses this to walk up to the Shipment and reach its dataset.
        ''' </summary>
        Public ReadOnly Property Parent() As Shipment
            Get
                Return m_Parent
            End Get
        End Property

        ''' <summary>
        ''' Read from the raw DataRow as a Guid and formatted as a string, like
        ''' Shipment.GUIDShipment. The detail lookup depends on this value.
        ''' </summary>
        Public ReadOnly Property GUIDShipmentOrder() As String
            Get
                Return Common.ToStringGuid(m_Row.DataRow.Value(Of Guid)("GUIDShipmentOrder"))
            End Get
        End Property

        ''' <summary>
        ''' Returned as the typed row's string, not re-read as a Guid. It should match the owning
        ''' Shipment's GUIDShipment, but nothing here checks that.
        ''' </summary>
        Public ReadOnly Property GUIDShipment() As String
            Get
                Return m_Row.GUIDShipment
            End Get
        End Property

        Public ReadOnly Property GUIDOrder() As String
            Get
                Return m_Row.GUIDOrder
            End Get
        End Property

    End Class


    ''' <summary>
    ''' The detail lines of one ShipmentOrder. Rows are found two levels up: through the order's
    ''' Shipment to the shared dataset, then by the order's GUID.
    ''' </summary>
    Public Class ShipmentOrderDetails
        Inherits OurObservableBindingList(Of ShipmentOrderDetail)

        Public Sub New(Parent As ShipmentOrder)
            ' Needs the ShipmentOrder to have its Parent set already, otherwise the walk to Data
            ' fails before the lookup runs.
            Dim Rows = Parent.Parent.Data.ShipmentOrderDetailByGUIDShipmentOrder.FindDataRows(Common.ToGuid(Parent.GUIDShipmentOrder))

            For Each ChildRow In Rows
                Dim ChildObject = New ShipmentOrderDetail(Parent, ChildRow)
                If ChildRow.MarkedAsDeleted Then
                    m_MarkedForDeletion.Add(ChildObject)
                Else
                    Me.Add(ChildObject)
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One detail line under a ShipmentOrder. It keeps its parent in m_Parent but does not expose
    ''' it.
    ''' </summary>
    Public Class ShipmentOrderDetail

        Private m_Parent As ShipmentOrder
        Private m_Row As tbShipmentOrderDetailDataRow

        Public Sub New(Parent As ShipmentOrder, Row As DataRow)
            Me.New(Parent, New tbShipmentOrderDetailDataRow(Row))
        End Sub

        Public Sub New(Parent As ShipmentOrder, Row As tbShipmentOrderDetailDataRow)
            m_Parent = Parent : m_Row = Row
        End Sub

        Public ReadOnly Property GUIDShipmentOrderDetail() As String
            Get
                Return m_Row.GUIDShipmentOrderDetail
            End Get
        End Property

        Public ReadOnly Property GUIDShipmentOrder() As String
            Get
                Return m_Row.GUIDShipmentOrder
            End Get
        End Property

        Public ReadOnly Property GUIDOrderDetail() As String
            Get
                Return m_Row.GUIDOrderDetail
            End Get
        End Property

        ''' <summary>
        ''' Typed as Object, unlike the Decimal? quantities on packs and items. Callers must convert
        ''' the value themselves and cannot rely on getting a nullable number.
        ''' </summary>
        Public ReadOnly Property QtyScheduled() As Object
            Get
                Return m_Row.QtyScheduled
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The packs of one shipment, found through the ShipmentPackByGUIDShipment lookup on the
    ''' shipment's GUID.
    ''' </summary>
    Public Class ShipmentPacks
        Inherits OurObservableBindingList(Of ShipmentPack)

        Public Sub New(Parent As Shipment)

            ' The lookup key is the parent's formatted GUID parsed back into a Guid, the same
            ' round trip ShipmentOrders uses.
            Dim Rows = Parent.Data.ShipmentPackByGUIDShipment.FindDataRows(Common.ToGuid(Parent.GUIDShipment))
            For Each ChildRow In Rows
                Dim ChildObject = New ShipmentPack(Parent, ChildRow)
                ' Only the MarkedAsDeleted flag decides the split. A pack flagged Voided still
                ' lands in the visible list.
                If ChildRow.MarkedAsDeleted Then
                    m_MarkedForDeletion.Add(ChildObject)
                Else
                    Me.Add(ChildObject)
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' One pack of a shipment. It holds the Shipment directly so that ShipmentItems can reach the
    ''' dataset through Parent.
    ''' </summary>
    Public Class ShipmentPack

        Private m_Parent As Shipment
        Private m_Row As tbShipmentPackDataRow

        ''' <summary>
        ''' Accepts the plain DataRow that the lookup returns and wraps it in the typed row.
        ''' </summary>
        Public Sub New(Parent As Shipment, Row As DataRow)
            Me.New(Parent, New tbShipmentPackDataRow(Row))
        End Sub

        Public Sub New(Parent As Shipment, Row As tbShipmentPackDataRow)
            m_Parent = Parent : m_Row = Row
        End Sub


        ''' <summary>
        ''' ShipmentItems uses this to walk up to the dataset, so a pack built without a parent
        ''' cannot load its items.
        ''' </summary>
        Public ReadOnly Property Parent() As Shipment
            Get
                Return m_Parent
            End Get
        End Property

        ''' <summary>
        ''' Read from the raw DataRow as a Guid and formatted as a string. ShipmentItems parses it
        ''' back to find the pack's items.
        ''' </summary>
        Public ReadOnly Property GUIDShipmentPack() As String
            Get
                Return Common.ToStringGuid(m_Row.DataRow.Value(Of Guid)("GUIDShipmentPack"))
            End Get
        End Property
        Public ReadOnly Property PackNumber() As Integer?
            Get
                Return m_Row.PackNumber
            End Get
        End Property

        ''' <summary>
        ''' The pack's own shipped quantity, read from its row. It is not computed from the items in
        ''' the pack.
        ''' </summary>
        Public ReadOnly Property QtyShipped() As Decimal?
            Get
                Return m_Row.QtyShipped
            End Get
        End Property
        Public ReadOnly Property Weight() As Decimal?
            Get
                Return m_Row.Weight
            End Get
        End Property
        Public ReadOnly Property WeightUnit() As String
            Get
                Return m_Row.WeightUnit
            End Get
        End Property
        Public ReadOnly Property OuterPack() As Integer?
            Get
                Return m_Row.OuterPack
            End Get
        End Property
        Public ReadOnly Property InnerPack() As Integer?
            Get
                Return m_Row.InnerPack
            End Get
        End Property
        Public ReadOnly Property PackagingCode() As String
            Get
                Return m_Row.PackagingCode
            End Get
        End Property
        Public ReadOnly Property CarrierPackageID() As String
            Get
                Return m_Row.CarrierPackageID
            End Get
        End Property
        Public ReadOnly Property PackageID() As String
            Get
                Return m_Row.PackageID
            End Get
        End Property
        Public ReadOnly Property StoreLocation() As String
            Get
                Return m_Row.StoreLocation
            End Get
        End Property
        ''' <summary>
        ''' Voided and VoidDate are separate columns, and nothing here keeps them in step.
        ''' </summary>
        Public ReadOnly Property Voided() As Boolean
            Get
                Return m_Row.Voided
            End Get
        End Property
        Public ReadOnly Property VoidDate() As Date?
            Get
                Return m_Row.VoidDate
            End Get
        End Property
        Public ReadOnly Property NotBillable() As Boolean
            Get
                Return m_Row.NotBillable
            End Get
        End Property
        Public ReadOnly Property Comment() As String
            Get
                Return m_Row.Comment
            End Get
        End Property
        ''' <summary>
        ''' These amounts and charges share names with the ones on Shipment but are read from the
        ''' pack row, so the two levels can disagree.
        ''' </summary>
        Public ReadOnly Property CODAmount() As Decimal?
            Get
                Return m_Row.CODAmount
            End Get
        End Property
        Public ReadOnly Property DeclaredValue() As Decimal?
            Get
                Return m_Row.DeclaredValue
            End Get
        End Property
        Public ReadOnly Property ShippingCharge() As Decimal?
            Get
                Return m_Row.ShippingCharge
            End Get
        End Property
        Public ReadOnly Property HandlingCharge() As Decimal?
            Get
                Return m_Row.HandlingCharge
            End Get
        End Property
        ''' <summary>
        ''' Read from the pack row, independent of Shipment.ShipmentDate.
        ''' </summary>
        Public ReadOnly Property ShipmentDate() As Date?
            Get
                Return m_Row.ShipmentDate
            End Get
        End Property
        Public ReadOnly Property WebPackageID() As String
            Get
                Return m_Row.WebPackageID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The items in one pack. Rows are found two levels up: through the pack's Shipment to the
    ''' shared dataset, then by the pack's GUID.
    ''' </summary>
    Public Class ShipmentItems
        Inherits OurObservableBindingList(Of ShipmentItem)

        Public Sub New(Parent As ShipmentPack)

            ' Like the other collections, this runs FindDataRows on the parsed parent GUID. Here
            ' the parent is a pack, so the walk is Parent.Parent.Data.
            Dim Rows = Parent.Parent.Data.ShipmentItemByGUIDShipmentPack.FindDataRows(Common.ToGuid(Parent.GUIDShipmentPack))

            ' Deleted items go to m_MarkedForDeletion and all others to the list, the same split
            ' every collection in this tree uses.
            For Each ChildRow In Rows
                Dim ChildObject = New ShipmentItem(Parent, ChildRow)
                If ChildRow.MarkedAsDeleted Then
                    m_MarkedForDeletion.Add(ChildObject)
                Else
                    Me.Add(ChildObject)
                End If
            Next
        End Sub

    End Class

    ''' <summary>
    ''' One item line inside a pack. It keeps the pack in m_Parent but does not expose it.
    ''' </summary>
    Public Class ShipmentItem

        Private m_Parent As ShipmentPack
        Private m_Row As tbShipmentItemDataRow

        Public Sub New(Parent As ShipmentPack, Row As DataRow)
            Me.New(Parent, New tbShipmentItemDataRow(Row))
        End Sub

        Public Sub New(Parent As ShipmentPack, Row As tbShipmentItemDataRow)
            m_Parent = Parent : m_Row = Row
        End Sub

        ''' <summary>
        ''' Returned as the typed row's string, unlike the pack and order GUIDs, which are read from
        ''' the raw DataRow as Guids.
        ''' </summary>
        Public ReadOnly Property GUIDShipmentItem() As String
            Get
                Return m_Row.GUIDShipmentItem
            End Get
        End Property

        Public ReadOnly Property GUIDShipmentPack() As String
            Get
                Return m_Row.GUIDShipmentPack
            End Get
        End Property

        ''' <summary>
        ''' Ties the item to an order line as well as to its pack, so one item row links both
        ''' branches of the shipment.
        ''' </summary>
        Public ReadOnly Property GUIDShipmentOrder() As String
            Get
                Return m_Row.GUIDShipmentOrder
            End Get
        End Property

        Public ReadOnly Property GUIDOrderDetail() As String
            Get
                Return m_Row.GUIDOrderDetail
            End Get
        End Property

        ''' <summary>
        ''' Nullable, so an item with no line number yields Nothing instead of zero.
        ''' </summary>
        Public ReadOnly Property LineNumber() As Integer?
            Get
                Return m_Row.LineNumber
            End Get
        End Property

        Public ReadOnly Property QtyShipped() As Decimal?
            Get
                Return m_Row.QtyShipped
            End Get
        End Property

    End Class

End Namespace
