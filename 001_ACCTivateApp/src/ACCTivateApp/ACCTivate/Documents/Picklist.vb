Imports ACCTivateApp.ACCTivate.DataExchange
Imports System.ComponentModel

Namespace ACCTivateApp.ACCTivate.Documents
''' <summary>
''' Picklist wraps a single tbPicklist row and the tables that belong with it. Init turns the
''' picklist order, detail and lot rows into PicklistOrder and PicklistDetail objects.
''' GenerateUpdateStatements and Update turn pending changes into SQL commands, including
''' workflow-status changes on the related sales orders. The shared functions build new picklists
''' from scheduled order lines, cancel or trim picklists for given orders, and mark picklists as
''' being picked.
''' </summary>
Public Class Picklist
    Implements ACCTivateAppInterfaces.IPicklist
    Implements IBusinessLogicObject
    Implements INotifyPropertyChanged

    ''' <summary>
    '''   Picklist statuses
    ''' </summary>
    Public NotInheritable Class Status
        ''' <summary>Open (Ready to Pick)</summary>
        Public Const ReadyToPick = "O"
        ''' <summary>In Progress</summary>
        Public Const BeingPicked = "B"
        ''' <summary>On Hold</summary>
        Public Const OnHold = "H"
        ''' <summary>Picked</summary>
        Public Const Picked = "C"
        ''' <summary>Partially Invoiced</summary>
        Public Const PartiallyInvoiced = "P"
        ''' <summary>Fully Invoiced</summary>
        Public Const Invoiced = "I"
        ''' <summary>Cancelled</summary>
        Public Const Cancelled = "X"
    End Class

    ''' <summary>
    ''' Every database query and every company option lookup in this class goes through this
    ''' session, so each constructor assigns it before calling Init.
    ''' </summary>
    Protected m_Session As Session
    Protected m_Log As ACCTivateApp.ACCTivate.DataExchange.Log
    ''' <summary>
    ''' Typed wrapper around the one tbPicklist row this object stands for, and every scalar
    ''' property reads and writes through it. Init creates a new row in m_PicklistTable when no
    ''' constructor found one, so after construction it is never Nothing.
    ''' </summary>
    Protected Friend m_DataRow As Tables.tbPicklistDataRow
    ''' <summary>
    ''' WithEvents lets m_PicklistTable_ColumnChanged raise PropertyChanged. The table can hold rows
    ''' of other picklists, so the handler filters by GUIDPicklist.
    ''' </summary>
    Protected Friend WithEvents m_PicklistTable As DataTable
    Protected Friend m_PicklistOrderTable As DataTable
    ''' <summary>
    ''' Built in Init, filtered to this picklist's GUID and sorted by Sequence, so m_Orders is
    ''' filled in picking order.
    ''' </summary>
    Protected Friend m_PicklistOrderView As DataView
    Protected Friend m_OrderTable As DataTable
    ''' <summary>
    ''' Sorted on GUIDOrder so FindRow can look up by key. GetOrderRow also finds rows merged into
    ''' m_OrderTable later, because a DataView tracks changes to its table.
    ''' </summary>
    Protected Friend m_OrderByGUIDOrder As DataView
    ''' <summary>
    ''' WithEvents forwards column changes on detail rows to the matching PicklistDetail through
    ''' m_DetailTable_ColumnChanged.
    ''' </summary>
    Protected Friend WithEvents m_DetailTable As DataTable
    Protected Friend m_DetailView As DataView
    ''' <summary>
    ''' WithEvents forwards column changes on lot rows to the owning PicklistDetail through
    ''' m_LotTable_ColumnChanged.
    ''' </summary>
    Protected Friend WithEvents m_LotTable As DataTable
    ''' <summary>
    ''' Shared by every PicklistDetail and sorted on GUIDPicklistDetail so each detail can find its
    ''' own lot rows. It also includes deleted rows, so lots marked for removal stay reachable.
    ''' </summary>
    Protected Friend m_LotViewByGUIDPicklistDetail As DataView
    Protected Friend m_OrderDetailTable As DataTable
    Protected Friend m_OrderDetailByGUIDOrderDetail As DataView
    Protected Friend m_ProductTable As DataTable
    Protected Friend m_ProductByGUIDProduct As DataView
    ''' <summary>
    ''' Only the loading constructor and the DataSet constructor (when the set has such a table)
    ''' fill this; otherwise Init creates an empty table for m_INVLotSerials to work on.
    ''' </summary>
    Protected Friend m_INVLotSerialTable As DataTable
    ''' <summary>
    ''' Loaded only when the picklist row is already in the database, or passed in by the caller, so
    ''' it and its view below can be Nothing for a picklist that has not been saved.
    ''' </summary>
    Protected Friend m_ShipmentPicklistDetailTable As DataTable
    ''' <summary>
    ''' Nothing whenever m_ShipmentPicklistDetailTable is Nothing, so callers of
    ''' ShipmentPicklistDetailByGUIDPicklistDetail must check for it.
    ''' </summary>
    Protected Friend m_ShipmentPicklistDetailByGUIDPicklistDetail As DataView
    Protected Friend m_Orders As New PicklistOrders
    ''' <summary>
    ''' The details collection is handed this picklist so its members can reach the shared tables
    ''' and views kept here.
    ''' </summary>
    Protected Friend m_Details As New PicklistDetails(Me)
    Protected Friend m_INVLotSerials As InventoryLotSerials
    ''' <summary>
    ''' These Has...Details flags are lazy caches: Nothing means not yet computed. The first read
    ''' scans Details and stores True or False, and nothing in this class resets them afterwards.
    ''' </summary>
    Protected Friend m_HasCatchweightDetails As System.Nullable(Of Boolean)
    Protected Friend m_HasPricedByWeightDetails As System.Nullable(Of Boolean)
    Protected Friend m_HasPricedByLengthDetails As System.Nullable(Of Boolean)
    Protected Friend m_HasVariableLengthDetails As System.Nullable(Of Boolean)
    Protected Friend m_HasVariableWeightDetails As System.Nullable(Of Boolean)
    ''' <summary>
    ''' The CASE expression returns 1 or 0 as HasPicture, so the picture column itself never has to
    ''' be read to learn whether a product has one.
    ''' </summary>
    Protected Const ProductColumns = "GUIDProduct, ProductID, Description, " & _
                            "Unit, UPC, InventoryControlType, AssemblyType, " & _
                            "VariableWeight, VariableLength, " & _
                            "CASE WHEN ProductPicture IS NULL THEN 0 " & _
                            "ELSE 1 END AS [HasPicture]"
    Protected Const OrderColumns = "*"
    Protected Const OrderJoin = ""
    ' GUIDs of workflow statuses
    Public Const PickOnHoldGUID As String = "{DF58E305-4A71-41DF-A66F-868333C42E7C}" 'Pick On Hold
    ''' <summary>
    ''' These workflow-status keys are written into tbOrders.GUIDOrderWorkFlowStatus by the SQL
    ''' built in GetUpdateGUIDOrderWorkFlowStatusSQL, GenerateUpdateStatements and MarkBeingPicked.
    ''' </summary>
    Public Const PickInProgressGUID As String = "{C805B689-57BD-4386-B122-D460B9D06B25}" 'Pick In Progress
    Public Const PickedGUID As String = "{096F7F59-3881-482D-B7E4-11FDEE7ABEBF}" 'Picked
    Public Const ReadyToPickGUID As String = "{B252DE42-8847-4392-9182-4104E6F9AE55}" 'Ready To Pick
    Public Const NotReadyToPickGUID As String = "{FB76FC0A-DAFB-4D9B-BD39-C3870F498ED9}" 'Not Ready To Pick
    Public Const PickPendingGUID As String = "{F4F16A1E-1C71-4D42-AE2A-C90F46665EE0}" 'Pick Pending
    ''' <summary>
    ''' Lazy cache for HasMissingLocations. ClearMissingLocationsFlag sets it back to Nothing so the
    ''' next read scans the details again.
    ''' </summary>
    Private m_HasMissingLocations As System.Nullable(Of Boolean)

    Public Sub New(ByVal Session As Session, ByVal GUIDPicklist As Guid)
        m_Session = Session
        ' Details come back ordered by Sequence and lots by lot number. The LEFT JOIN keeps lot
        ' rows whose GUIDINVLotSerial has no tbINVLotSerial match; they simply sort by a null
        ' number.
        Dim Query As String = "DECLARE @GUIDPicklist UNIQUEIDENTIFIER " & _
                "SELECT @GUIDPicklist = " & DBQuote(ToStringGuid(GUIDPicklist), False) & _
                " SELECT * " & _
                "FROM tbPicklist " & _
                "WHERE GUIDPicklist = @GUIDPicklist " & _
                "SELECT * " & _
                "FROM tbPicklistOrder " & _
                "WHERE GUIDPicklist = @GUIDPicklist " & _
                "SELECT * " & _
                "FROM tbPicklistDetail " & _
                "WHERE GUIDPicklist = @GUIDPicklist " & _
                "ORDER BY Sequence " & _
                "SELECT pdl.* " & _
                "FROM tbPicklistDetailLot pdl " & _
                "LEFT JOIN tbINVLotSerial ils ON ils.GUIDINVLotSerial = pdl.GUIDINVLotSerial " & _
                "WHERE pdl.GUIDPicklist = @GUIDPicklist " & _
                "ORDER BY ils.Number " & _
                "SELECT * " & _
                "FROM Orders o" & _
                " WHERE GUIDOrder IN (SELECT GUIDOrder FROM tbPicklistOrder plo WHERE plo.GUIDPicklist = @GUIDPicklist) " & _
                "SELECT * " & _
                "FROM tbOrderDetail od " & _
                "WHERE GUIDOrderDetail IN (SELECT GUIDOrderDetail FROM tbPicklistDetail pld WHERE pld.GUIDPicklist = @GUIDPicklist) " & _
                "SELECT GUIDProduct, ProductID, Description, " & _
                "Unit, UPC, InventoryControlType, AssemblyType, " & _
                "VariableWeight, VariableLength, " & _
                "CASE WHEN ProductPicture IS NULL THEN 0 " & _
                "ELSE 1 END AS [HasPicture] " & _
                "FROM Product " & _
                "WHERE GUIDProduct IN (SELECT GUIDProduct FROM tbOrderDetail od " & _
                "INNER JOIN tbPicklistDetail pld ON pld.GUIDOrderDetail = od.GUIDOrderDetail " & _
                "WHERE pld.GUIDPicklist = @GUIDPicklist) " & _
                "SELECT * FROM tbINVLotSerial " & _
                "WHERE GUIDINVLotSerial IN (SELECT GUIDINVLotSerial " & _
                                        "FROM tbPicklistDetailLot pldl " & _
                                        "WHERE pldl.GUIDPicklist = @GUIDPicklist)"
        ' The name array is matched to the result sets in order, so it must list them in the same
        ' order as the SELECTs above, from Picklist through INVLotSerial. Reordering one without
        ' the other would bind rows to the wrong table.
        With m_Session.Connections.ReturnDataSet(Query, _
                        New String() {"Picklist", "PicklistOrder", _
                                      "Detail", "Lot", "Order", _
                                "OrderDetail", "Product", "INVLotSerial"}, _
                                False)
            m_INVLotSerialTable = .Tables("INVLotSerial")
            m_PicklistTable = .Tables("Picklist")
            m_PicklistOrderTable = .Tables("PicklistOrder")
            m_DetailTable = .Tables("Detail")
            m_LotTable = .Tables("Lot")
            m_OrderTable = .Tables("Order")
            m_OrderDetailTable = .Tables("OrderDetail")
            m_ProductTable = .Tables("Product")
        End With
        ' An unknown GUID gives an empty Picklist table, so m_DataRow stays Nothing. Init then
        ' creates a fresh row instead of failing.
        If m_PicklistTable.Rows.Count > 0 Then
            m_DataRow = New Tables.tbPicklistDataRow(m_PicklistTable.Rows(0))
        End If
        ' Init has to run after every table field is assigned, because it builds its views and
        ' wrappers from those fields.
        Init()
    End Sub

    ''' <summary>
    ''' This constructor is used to create a new picklist in memory.
    ''' </summary>
    Friend Sub New(ByVal Session As Session)
        ' Builds an empty in-memory picklist. Because the order, order-detail and product tables
        ' are set here, Init runs no lookup queries for them. It only creates the lot-serial table
        ' and, if the new row counts as in the database, the shipment table.
        m_Session = Session
        m_PicklistTable = Tables.tbPicklistDataRow.NewTable()
        m_PicklistOrderTable = Tables.tbPicklistOrderDataRow.NewTable()
        m_DetailTable = Tables.tbPicklistDetailDataRow.NewTable()
        m_LotTable = Tables.tbPicklistDetailLotDataRow.NewTable()
        m_OrderTable = Tables.tbPicklistDetailDataRow.NewTable()
        m_OrderDetailTable = Tables.tbOrderDetailLotDataRow.NewTable()
        m_ProductTable = Tables.tbProductDataRow.NewTable()
        Init()
    End Sub

    ''' <summary>
    ''' The DataSet may hold several picklists, and GUIDPicklist picks this one. Order, order-detail
    ''' and product tables are not taken from the set, so Init loads them from the GUIDs found in
    ''' the detail table. Note that this set's detail and lot tables are named "PicklistDetail" and
    ''' "PicklistDetailLot".
    ''' </summary>
    Friend Sub New(ByVal Session As Session, ByVal PicklistData As DataSet, ByVal GUIDPicklist As Guid)
        m_Session = Session

        If PicklistData.Tables.Contains("INVLotSerial") Then
            m_INVLotSerialTable = PicklistData.Tables("INVLotSerial")
        End If

        m_PicklistTable = PicklistData.Tables("Picklist")
        m_PicklistOrderTable = PicklistData.Tables("PicklistOrder")
        m_DetailTable = PicklistData.Tables("PicklistDetail")
        m_LotTable = PicklistData.Tables("PicklistDetailLot")

        For Each PicklistRow As DataRow In m_PicklistTable.Rows
            ' The TypeOf test skips DBNull or other non-Guid values before Equals. If no row
            ' matches, m_DataRow stays Nothing and Init adds a new row to the shared table.
            If TypeOf PicklistRow("GUIDPicklist") Is Guid AndAlso GUIDPicklist.Equals(PicklistRow("GUIDPicklist")) Then
                m_DataRow = New Tables.tbPicklistDataRow(PicklistRow)
                Exit For
            End If
        Next
        Init()
    End Sub

    ''' <summary>
    ''' Called when a new picklist is created from existing data already read from the
    ''' database and when a picklist is copied.
    ''' </summary>
    ''' <param name="PicklistRow">The picklist row.</param>
    ''' <param name="PicklistTable">The tbPicklist table.</param>
    ''' <param name="PicklistOrderTable">The tbPicklsitOrder table.</param>
    ''' <param name="DetailTable">The tbPicklistDetail table.</param>
    ''' <param name="LotTable">The tbPicklistDetailLot table.</param>
    ''' <param name="OrderTable">The Orders table.</param>
    ''' <param name="OrderDetailTable">The tbOrderDetail table.</param>
    ''' <param name="ProductTable">The Product table.</param>
    ''' <param name="ShipmentPicklistDetailTable">The ShipmentPicklistDetail table.</param>
    ''' <remarks>Used to avoid reading data a second time when it is already available.</remarks>
    Friend Sub New(ByVal Session As Session, ByVal PicklistRow As DataRow, _
                   ByVal PicklistTable As DataTable, ByVal PicklistOrderTable As DataTable, _
                   ByVal DetailTable As DataTable, ByVal LotTable As DataTable, _
                   ByVal OrderTable As DataTable, ByVal OrderDetailTable As DataTable, _
                   ByVal ProductTable As DataTable, ByVal ShipmentPicklistDetailTable As DataTable)
        ' The tables are stored by reference, not copied, so the caller and this object see the
        ' same rows. Any of the order, order-detail, product or shipment tables passed as Nothing,
        ' as CreatePicklist does, are filled by Init.
        m_Session = Session
        m_PicklistTable = PicklistTable
        m_PicklistOrderTable = PicklistOrderTable
        m_DetailTable = DetailTable
        m_LotTable = LotTable
        m_OrderTable = OrderTable
        m_OrderDetailTable = OrderDetailTable
        m_ProductTable = ProductTable
        m_ShipmentPicklistDetailTable = ShipmentPicklistDetailTable
        m_DataRow = New Tables.tbPicklistDataRow(PicklistRow)
        Init()
    End Sub

    ''' <summary>
    ''' Common finishing step for all constructors. It makes sure a header row and a lot-serial
    ''' table exist, loads any missing lookup tables, builds the GUID-filtered and key-sorted views,
    ''' and then wraps every order and detail row.
    ''' </summary>
    Private Sub Init()
        If m_DataRow Is Nothing Then
            m_DataRow = New Tables.tbPicklistDataRow(m_PicklistTable)
        End If

        If m_INVLotSerialTable Is Nothing Then
            m_INVLotSerialTable = Tables.tbINVLotSerialDataRow.NewTable()
        End If

        If m_INVLotSerials Is Nothing Then
            m_INVLotSerials = New InventoryLotSerials(m_Session, m_INVLotSerialTable)
        End If

        ' Lookup tables are loaded from the distinct GUIDs in the detail table. The order-detail
        ' line must come before the product line, because product GUIDs are read from
        ' m_OrderDetailTable.
        If m_OrderTable Is Nothing Then m_OrderTable = GetOrderTable(m_DetailTable.UniqueValues(Of Guid)("GUIDOrder").ToArray)
        If m_OrderDetailTable Is Nothing Then m_OrderDetailTable = GetOrderDetailTable(m_DetailTable.UniqueValues(Of Guid)("GUIDOrderDetail").ToArray)
        If m_ProductTable Is Nothing Then m_ProductTable = GetProductTable(m_OrderDetailTable.UniqueValues(Of Guid)("GUIDProduct").ToArray)
        ' A picklist that is not yet in the database has no shipments to read, so the table and
        ' its view stay Nothing for it.
        If m_ShipmentPicklistDetailTable Is Nothing Then
            If m_DataRow.InDatabase Then
                m_ShipmentPicklistDetailTable = GetShipmentPicklistDetailTable(ToGuid(m_DataRow.GUIDPicklist))
            End If
        End If

        ' Each filter embeds this picklist's GUID, so several Picklist objects sharing the same
        ' tables (as with the DataSet constructor) each see only their own rows. Orders use
        ' CurrentRows, so deleted order rows are not wrapped.
        m_PicklistOrderView = New DataView(m_PicklistOrderTable, _
                "GUIDPicklist = '" & ToGuid(m_DataRow.GUIDPicklist).ToString & "'", _
                 "Sequence", _
                 DataViewRowState.CurrentRows)
        ' Unlike the order view, this one includes Deleted rows. The loop at the end of Init can
        ' then route such details into m_Details.MarkedForDeletion rather than losing them.
        m_DetailView = New DataView(m_DetailTable, _
                "GUIDPicklist = '" & ToGuid(m_DataRow.GUIDPicklist).ToString & "'", _
                "Sequence", _
                DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Unchanged)
        m_LotViewByGUIDPicklistDetail = New DataView(m_LotTable, _
                "GUIDPicklist = '" & ToGuid(m_DataRow.GUIDPicklist).ToString & "'", _
                "GUIDPicklistDetail", _
                DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Unchanged)
        ' These three views have no filter and exist only for FindRow by key in GetOrderRow,
        ' GetOrderDetailRow and GetProductRow.
        m_OrderByGUIDOrder = New DataView(m_OrderTable, "", "GUIDOrder", DataViewRowState.CurrentRows)
        m_OrderDetailByGUIDOrderDetail = New DataView(m_OrderDetailTable, "", "GUIDOrderDetail", DataViewRowState.CurrentRows)
        m_ProductByGUIDProduct = New DataView(m_ProductTable, "", "GUIDProduct", DataViewRowState.CurrentRows)
        ' Only when shipment data exists is a key-sorted view built over it; otherwise the view is
        ' explicitly cleared to Nothing.
        If m_ShipmentPicklistDetailTable IsNot Nothing Then
            m_ShipmentPicklistDetailByGUIDPicklistDetail = New DataView(m_ShipmentPicklistDetailTable, "", "GUIDPicklistDetail", DataViewRowState.CurrentRows)
        Else
            m_ShipmentPicklistDetailByGUIDPicklistDetail = Nothing
        End If

        ' The view is sorted by Sequence, so m_Orders ends up in picklist sequence order.
        For Each OrderView As DataRowView In m_PicklistOrderView
            m_Orders.Add(New PicklistOrder(Me, OrderView.Row))
        Next
        ' Every detail gets the same lot view and finds its own lots in it by GUIDPicklistDetail.
        For Each DetailView As DataRowView In m_DetailView
            Dim Detail As New PicklistDetail(Me, DetailView.Row, m_LotViewByGUIDPicklistDetail)
            ' Details marked as deleted go to MarkedForDeletion and are kept out of the main list,
            ' so enumerating Details never yields them.
            If Detail.MarkedAsDeleted Then
                m_Details.MarkedForDeletion.Add(Detail)
            Else
                m_Details.Add(Detail)
            End If
        Next
    End Sub

    ' Tables
    Public ReadOnly Property PicklistTable() As DataTable
        Get
            Return m_PicklistTable
        End Get
    End Property
    Public ReadOnly Property DetailTable() As DataTable
        Get
            Return m_DetailTable
        End Get
    End Property
    Public ReadOnly Property LotTable() As DataTable
        Get
            Return m_LotTable
        End Get
    End Property

    ''' <summary>
    ''' General function used to split detail line picks.
    ''' </summary>
    Friend Function Split(ByVal Detail As PicklistDetail) As PicklistDetail

        ' Split moves the unpicked remainder of Detail onto a new line placed right after it. For
        ' example, with QtyToPick 10 and QtyPicked 4, the new line gets 6 to pick and the original
        ' keeps 4.
        Dim DetailPointer As New Tables.tbPicklistDetailDataRow(m_DetailTable.NewRow())
        DetailPointer.GUIDPicklistDetail = GetGUID()
        DetailPointer.GUIDPicklist = GUIDPicklist
        DetailPointer.GUIDOrder = Detail.GUIDOrder
        DetailPointer.GUIDOrderDetail = Detail.GUIDOrderDetail
        ' Clamped at zero when more was picked than asked for: QtyToPick 5 and QtyPicked 7 gives a
        ' new line with 0 to pick.
        DetailPointer.QtyToPick = Math.Max(Detail.QtyToPick.GetValueOrDefault() - Detail.QtyPicked.GetValueOrDefault(), 0D)

        ' Weight is divided in the same proportion as quantity unless WeightPicked is known. For
        ' example, Weight 20 with QtyToPick 10 and QtyPicked 4 gives 2 per unit, so the original
        ' keeps 8 and the new line gets 12. If WeightPicked is set, the original keeps exactly
        ' that weight. A missing QtyToPick divides by 1.
        If Detail.Weight IsNot Nothing Then
            Dim remainingWeight As Decimal?, weightPicked As Decimal? = Detail.WeightPicked
            If Not weightPicked.HasValue Then
                weightPicked = Detail.Weight / If(Detail.QtyToPick, 1D)
                remainingWeight = weightPicked * Detail.QtyPicked.GetValueOrDefault()
            Else
                remainingWeight = Detail.WeightPicked
            End If
            DetailPointer.Weight = Detail.Weight - remainingWeight
            Detail.SetWeight(remainingWeight)
        End If

        ' Same proportional rule as the weight block above, applied to Length and LengthPicked.
        If Detail.Length IsNot Nothing Then
            Dim remainingLength As Decimal?, lengthPicked As Decimal? = Detail.LengthPicked
            If Not lengthPicked.HasValue Then
                lengthPicked = Detail.Length / If(Detail.QtyToPick, 1D)
                remainingLength = lengthPicked * Detail.QtyPicked.GetValueOrDefault()
            Else
                remainingLength = Detail.LengthPicked
            End If
            DetailPointer.Length = Detail.Length - remainingLength
            Detail.SetLength(remainingLength)
        End If

        ' This must come after the weight and length blocks, since they divide by the original
        ' QtyToPick. Afterwards the original line asks only for what was already picked.
        Detail.SetQtyToPick(Detail.QtyPicked.GetValueOrDefault())

        ' We shift off the old lines while creating the new line.
        For i = 0 To Details.Count - 1
            Dim OrderDetail As PicklistDetail = Details(i)
            If OrderDetail.Sequence > Detail.Sequence Then
                OrderDetail.SetSequence(OrderDetail.Sequence + 1)
            End If
        Next
        DetailPointer.Sequence = Detail.Sequence + 1

        ' We copy the data to create the new line which is a split off of the old.
        m_DetailTable.Rows.Add(DetailPointer.DataRow)
        ' Assigning to Split sets the function's return value. The new detail shares the lot view
        ' but has no lot rows of its own yet.
        Split = New PicklistDetail(Me, DetailPointer.DataRow, m_LotViewByGUIDPicklistDetail)
        ' It is inserted directly after the original in m_Details, so the collection order keeps
        ' matching Sequence.
        m_Details.Insert(m_Details.IndexOf(Detail) + 1, Split)

    End Function

    ''' <summary>
    '''   Gets the GUID for a warehouse location. The location can contain 
    '''   wild-cards which must match one location.
    ''' </summary>
    ''' <param name="WHLocation">May contain wild-cards.</param>
    ''' <returns>GUIDWHLocation</returns>
    ''' <remarks>Throws an exception if no location is matched.</remarks>
    Protected Friend Function GetGUIDWHLocation(ByVal WHLocation As String) As String
        ' An empty name means no location and returns "" without a lookup. A non-empty name that
        ' resolves to no location in this picklist's warehouse throws, naming the location.
        If WHLocation <> "" Then
            Dim GUIDWHLocation As Guid? = ToNullableGuid(m_Session.Company.GetGUIDWHLocation(GUIDWarehouse, WHLocation, False))
            If Not GUIDWHLocation.HasValue Then
                Throw New Exception("Unknown location '" & WHLocation & "'")
            End If
            Return ToStringGuid(GUIDWHLocation)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    '''   Returns the description of a warehouse location.
    ''' </summary>
    Protected Friend Function GetWHLocation(ByVal GUIDWHLocation As String) As String
        ' Returns "" for an empty GUID or for a location the company lookup cannot find, rather
        ' than throwing.
        If GUIDWHLocation <> "" Then
            Dim Row As DataRow = m_Session.Company.GetWHLocationDataRow(GUIDWHLocation)
            If Row IsNot Nothing Then
                Return CStr2(Row("Description"))
            End If
        End If
        Return ""
    End Function

    ' Helper function
    Private Shared Function GuidToString(ByVal Value) As String
        ' Guid.Empty becomes "". Any other value, including one that is not a Guid, is handed to
        ' ToStringGuid unchanged.
        If TypeOf Value Is Guid AndAlso (Guid.Empty).Equals(CType(Value, Guid)) Then
            Return ""
        Else
            Return ToStringGuid(Value)
        End If
    End Function

    Private Shared Function ToNullableDecimal(ByVal Value) As Nullable(Of Decimal)
        ' Despite the nullable return type, Nothing and DBNull come back as 0, so callers always
        ' receive a value.
        Return If(IsDBNull(Value) OrElse Value Is Nothing, 0D, CDec2(Value))
    End Function


#Region "NEW PICKLIST"

    ''' <summary>
    ''' Looks up all existing lot/serials in the list to determine warehouse 
    ''' locations for the warehouse being picked from.
    ''' </summary>
    ''' <param name="GUIDWarehouse">The warehouse being picked from.</param>
    ''' <remarks>If a GUIDINVLotSerial is missing, no information is provided.</remarks>
    Private Shared Function GetLotSerialLocations(ByVal Session As Session, _
                ByVal GUIDWarehouse As Guid, _
                ByVal OrderDetailLots() As DataRow) As DataTable

        ' With no lot rows there is nothing to query, so an empty table with the two columns the
        ' caller sorts and reads is returned. The DataView over GUIDINVLotSerial can still be
        ' built on it.
        If OrderDetailLots Is Nothing Then
            Dim Table As New DataTable
            Table.Columns.Add("GUIDWHLocation", GetType(Guid))
            Table.Columns.Add("GUIDINVLotSerial", GetType(Guid))
            Return Table
        End If

        Dim Query As New System.Text.StringBuilder
        ' Starting from "1 = 0" lets every lot append an " OR (...)" clause the same way. If no
        ' lot has a GUIDINVLotSerial, the query matches nothing and returns an empty table.
        Query.Append("SELECT * FROM LotSerialLocation WHERE 1 = 0")
        For Each OrderDetailLot In OrderDetailLots
            If Not IsDBNull(OrderDetailLot("GUIDINVLotSerial")) Then
                Query.Append(" OR (GUIDINVLotSerial = '")
                Query.Append(ToStringGuid(OrderDetailLot("GUIDINVLotSerial")))
                Query.Append("' AND GUIDWarehouse = '")
                Query.Append(ToStringGuid(GUIDWarehouse))
                Query.Append("')")
            End If
        Next
        Return Session.Connections.ReturnDataTable(Query.ToString(), "LotSerialLocation", False)

    End Function

    ''' <summary>
    ''' Builds one unsaved picklist for a single warehouse. It writes the header, then one order row
    ''' per GUIDOrder, then one detail per location bucket of each scheduled line. Lot-serial stock
    ''' is placed first, then free stock at locations, then any remainder at the line's own
    ''' location. Returns Nothing when the warehouse has no lines.
    ''' </summary>
    Private Shared Function CreatePicklist(ByVal Session As Session, _
                                            ByVal GUIDWarehouse As Guid, _
                                            ByVal OrderDetailsByGUIDWarehouse As DataView, _
                                            ByVal LotsByGUIDOrderDetail As DataView, _
                                            ByVal GUIDOrders As List(Of Guid), _
                                            ByVal Description As String) As Picklist

        ' Read once and then narrowed per line below, because numbered products never start as
        ' picked in full.
        Dim PickedInFullByDefault As Boolean = Session.Company.GetOptionBool("OrderProcessing", "PickedInFullByDefault")

        ' The warehouse's rows are copied into their own table, so the product/location view built
        ' next sees only this warehouse's lines.
        Dim PicksTable = OrderDetailsByGUIDWarehouse.FindDataRows(GUIDWarehouse).CopyToDataTable
        If PicksTable.Rows.Count = 0 Then Return Nothing

        ' Used below to add back the QtyScheduled of every line in this batch that shares a
        ' product and location with a candidate location.
        Dim PicksByProductAndLocation As New DataView(PicksTable, "", "GUIDProduct, GUIDWHLocation", DataViewRowState.CurrentRows)

        Dim PicklistTable As DataTable = Tables.tbPicklistDataRow.NewTable()
        Dim PicklistOrderTable As DataTable = Tables.tbPicklistOrderDataRow.NewTable()
        Dim PicklistDetailTable As DataTable = Tables.tbPicklistDetailDataRow.NewTable()
        Dim PicklistDetailLotTable As DataTable = Tables.tbPicklistDetailLotDataRow.NewTable()

        Dim Picklist As New Tables.tbPicklistDataRow(PicklistTable)
        ' Tracks what this run has already reserved per product and location across all lines. Two
        ' lines for the same product therefore cannot both claim the same available stock.
        Dim Allocations As New Allocation
        Picklist.GUIDPicklist = GetGUID()
        Picklist.PicklistID = ""
        ' The description is cut to its first 30 characters.
        Picklist.Description = Left(Description, 30)
        Picklist.GUIDWarehouse = ToStringGuid(GUIDWarehouse)
        Picklist.PicklistStatus = "O"
        Picklist.CreatedBy = Session.User.LogonID
        Picklist.CreatedDate = Now
        Picklist.UpdatedBy = Session.User.LogonID
        Picklist.UpdatedDate = Now
        ' Starts at zero and is increased by each detail's weight share in the loop below.
        Picklist.Weight = 0D

        ' Sequence numbers start at 1 and follow the order of GUIDOrders, which CreatePicklists
        ' has already sorted by order number.
        Dim OrderSequence As Integer = 1
        For Each GUIDOrder As Guid In GUIDOrders
            Dim PicklistOrder As New Tables.tbPicklistOrderDataRow(PicklistOrderTable)
            PicklistOrder.GUIDPicklist = Picklist.GUIDPicklist
            PicklistOrder.GUIDPicklistOrder = GetGUID()
            PicklistOrder.GUIDOrder = ToStringGuid(GUIDOrder)
            PicklistOrder.Sequence = OrderSequence
            OrderSequence += 1
        Next

        For Each PickRow As DataRow In PicksTable.Rows
            Dim InventoryControlType As String = CStr2(PickRow("InventoryControlType"))

            ' When we are creating a picklist, we have to know whether this order detail 
            ' has already been picked. If it has been picked and is a inventory quantity, 
            ' then we do not need to add more to the picklist. If it has been picked and 
            ' is numbered, then we need to find out which pieces have not been picked 
            ' and add just those. Items that we add to a picklist will be picked unless 
            ' we are tracking line so we have to set the PickedInFullByDefault option to 
            ' false. We should not allow tracking if we are using alocations though.
            Dim PickedInFullByDefaultNew As Boolean = (PickedInFullByDefault AndAlso Not Product.IsNumbered(InventoryControlType))

            Dim GUIDProduct As Guid = ToGuid(PickRow("GUIDProduct"))

            ' Lots already chosen on the order line; only uninvoiced lots were loaded by
            ' CreatePicklists.
            Dim OrderDetailLots = LotsByGUIDOrderDetail.FindDataRows(PickRow("GUIDOrderDetail"))

            ' Locations are looked up once per line, for exactly this line's lots, and indexed by
            ' GUIDINVLotSerial.
            Dim LotSerialLocations As DataTable = GetLotSerialLocations(Session, GUIDWarehouse, OrderDetailLots)
            Dim LotSerialLocationsByGUIDINVLotSerial As New DataView(LotSerialLocations, "", "GUIDINVLotSerial", DataViewRowState.CurrentRows)

            ' Allocate inventory for this product and location.

            Dim LocationQtys As New LocationQtys

            ' Each lot with a lot/serial lands in the location where that lot is stocked, or else
            ' in the order line's location. It counts as both picked and to pick, and carries its
            ' row so it becomes a picklist detail lot. Lots without GUIDINVLotSerial are ignored.
            For Each LotRow In OrderDetailLots
                If Not IsDBNull(LotRow("GUIDINVLotSerial")) Then
                    Dim GUIDINVLotSerial As Guid = ToGuid(LotRow("GUIDINVLotSerial"))
                    Dim GUIDWHLocation As Guid? = ToNullableGuid(PickRow("GUIDWHLocation"))
                    Dim LotSerialLocation As DataRow = LotSerialLocationsByGUIDINVLotSerial.FindRow(GUIDINVLotSerial)
                    If LotSerialLocation IsNot Nothing Then
                        GUIDWHLocation = ToNullableGuid(LotSerialLocation("GUIDWHLocation"))
                    End If
                    Dim Qty = ToNullableDecimal(LotRow("Quantity"))
                    LocationQtys.Add(GUIDWHLocation, Qty, Qty, LotRow)
                    Allocations.Reserve(GUIDProduct, GUIDWHLocation, CDec2(Qty))
                End If
            Next

            ' We add unallocated picks in the order detail location.

            Dim RemainingToBeAllocated As Decimal = CDec2(PickRow("QtyScheduled")) - LocationQtys.QtyPicked.GetValueOrDefault()

            ' If we have not fully allocated lots, we have to allocate remaining stock AND
            ' if this order selects no lots then we do so here as well.

            If LocationQtys.Count = 0 OrElse _
                    CDec2(LocationQtys.QtyPicked) < CDec2(PickRow("QtyScheduled")) OrElse _
                    IsDBNull(PickRow("GUIDWHLocation")) Then
                ' Runs when no lot was placed, when lots cover less than QtyScheduled, or when the
                ' line has no location. For example, QtyScheduled 10 with lots totalling 6 leaves
                ' 4 to place.
                Dim GUIDWHLocation As Guid? = ToNullableGuid(PickRow("GUIDWHLocation"))
                ' Only a line without a location searches the warehouse for stock; a line with one
                ' sends its remainder straight to that location below.
                If Not GUIDWHLocation.HasValue Then
                    ' If no location is specified on the order, we locate inventory based on 
                    ' what is available at each location.

                    ' We must look at the qty scheduled on other picklists. 
                    Dim SQL As String = "SELECT GUIDWHLocation, Available " & _
                                    "FROM LocationSummary " & _
                                    "WHERE GUIDWarehouse = '" & _
                                    ToStringGuid(PickRow("GUIDWarehouse")) & _
                                    "' AND GUIDProduct = '" & _
                                    ToStringGuid(PickRow("GUIDProduct")) & _
                                    "' ORDER BY Available DESC"

                    ' Every location in the order line's warehouse that has this product, with its
                    ' Available figure, highest first.
                    Dim Locations As DataTable = Session.Connections.ReturnDataTable(SQL, "LocationSummary", False)
                    ' Adjust Available based on other picklists.
                    For Each Location As DataRow In Locations.Rows
                        Dim rowGUIDWHLocation As Guid? = ToNullableGuid(Location("GUIDWHLocation"))
                        Dim Available As Decimal = CDec2(Location("Available"))
                        ' Subtract off stock allocated on other 
                        ' picklists for this transaction.
                        Available -= Allocations.Reserved(GUIDProduct, rowGUIDWHLocation)
                        ' Worked example: Available 8, with 3 already reserved earlier in this run
                        ' and other batch lines at that location scheduling 2, becomes 8 - 3 + 2 =
                        ' 7.
                        Dim OtherPickRows = PicksByProductAndLocation.FindDataRows(GUIDProduct, ToAdoDotNetGuid(rowGUIDWHLocation))
                        For Each OtherPickRow As DataRow In OtherPickRows
                            Available += CDec2(OtherPickRow("QtyScheduled"))
                        Next
                        ' The adjusted value is written back into the row, so the view created
                        ' next sorts on the adjusted figures, not the database ones.
                        Location("Available") = Available
                    Next
                    ' Now we iterate over the Locations amount of each 
                    ' and adding the amounts the current picklist will pick.
                    Dim RowIndex As Integer = 0
                    ' Sorted again because the adjustments may change which location has the most.
                    Dim LocationsByAvailable As New DataView(Locations, "", "Available DESC", DataViewRowState.CurrentRows)
                    ' Greedy fill from the largest adjusted Available down. Needing 10 with A at 6
                    ' and B at 5 takes 6 from A and 4 from B, then stops.
                    While RemainingToBeAllocated > 0 AndAlso RowIndex < LocationsByAvailable.Count
                        ' Pick whatever is available at this location.
                        Dim LocationRow As DataRow = LocationsByAvailable(RowIndex).Row
                        Dim rowGUIDWHLocation As Guid? = ToNullableGuid(LocationRow("GUIDWHLocation"))
                        ' A negative Available counts as zero, and locations that give nothing add
                        ' no bucket.
                        Dim QtyPicked = System.Math.Max(CDec2(LocationRow("Available")), 0D)
                        QtyPicked = System.Math.Min(RemainingToBeAllocated, QtyPicked)
                        If QtyPicked > 0 Then
                            ' QtyToPick always gets the amount, but QtyPicked only does when the
                            ' line may be picked in full; otherwise it records 0.
                            LocationQtys.Add(ToNullableGuid(LocationRow("GUIDWHLocation")), _
                                If(PickedInFullByDefaultNew, QtyPicked, 0D), _
                                QtyPicked, _
                                Nothing)
                            Allocations.Reserve(GUIDProduct, rowGUIDWHLocation, QtyPicked)
                            RemainingToBeAllocated -= QtyPicked
                        End If
                        RowIndex += 1
                    End While
                End If
                ' Any remainder, or the whole line when no bucket was made at all, goes to the
                ' order line's own location. That location is the one read at the top of this
                ' block, which can be Nothing and then lands in the null-location bucket.
                If LocationQtys.Count = 0 OrElse RemainingToBeAllocated > 0 Then
                    ' If there is still some unallocated stock we put it into the 
                    ' location specified on the order.
                    LocationQtys.Add(GUIDWHLocation, _
                        If(PickedInFullByDefaultNew, RemainingToBeAllocated, 0D), _
                        RemainingToBeAllocated, _
                        Nothing)
                    Allocations.Reserve(GUIDProduct, GUIDWHLocation, RemainingToBeAllocated)
                End If
            End If

            ' One detail row per location bucket, so a line drawn from two locations becomes two
            ' picklist details with the same GUIDOrderDetail.
            For Each LocationQty In LocationQtys
                ' Create detail for product sold.
                Dim PicklistDetail As New Tables.tbPicklistDetailDataRow(PicklistDetailTable)
                PicklistDetail.GUIDPicklist = Picklist.GUIDPicklist
                PicklistDetail.GUIDPicklistDetail = GetGUID()
                PicklistDetail.GUIDOrder = ToStringGuid(PickRow("GUIDOrder"))
                PicklistDetail.GUIDOrderDetail = ToStringGuid(PickRow("GUIDOrderDetail"))
                PicklistDetail.GUIDWHLocation = ToStringGuid(LocationQty.GUIDWHLocation)
                ' Each bucket takes its share of the line's total weight (the query already
                ' multiplied by QtyScheduled). For example, QtyScheduled 10, weight 50 and a
                ' bucket of 4 gives 20. With QtyScheduled 0, every bucket gets the full weight.
                Dim WeightShare As Decimal = If(CDec2(PickRow("QtyScheduled")) = 0D, 1D, CDec2(LocationQty.QtyToPick) / CDec2(PickRow("QtyScheduled")))
                PicklistDetail.Weight = CDec2(PickRow("Weight")) * WeightShare
                ' Length is copied whole to every bucket rather than shared out like weight.
                PicklistDetail.Length = ZeroIfNull(PickRow("Length"))
                ' The header weight is the sum of the detail weights written just above.
                Picklist.Weight += CDec2(PickRow("Weight")) * WeightShare
                ' Each lot row in the bucket becomes a picklist detail lot whose QtyToPick and
                ' QtyPicked both equal the lot quantity, with the lot's weight and length as
                ' picked values.
                For Each rowOrderDetailLot In LocationQty.OrderDetailLots
                    Dim OrderDetailLot As New Tables.tbOrderDetailLotDataRow(rowOrderDetailLot)
                    Dim PicklistDetailLot As New Tables.tbPicklistDetailLotDataRow(PicklistDetailLotTable)
                    PicklistDetailLot.GUIDPicklist = Picklist.GUIDPicklist
                    PicklistDetailLot.GUIDPicklistDetail = PicklistDetail.GUIDPicklistDetail
                    PicklistDetailLot.GUIDPicklistDetailLot = GetGUID()
                    PicklistDetailLot.GUIDOrder = PicklistDetail.GUIDOrder
                    PicklistDetailLot.GUIDOrderDetail = PicklistDetail.GUIDOrderDetail
                    PicklistDetailLot.GUIDINVLotSerial = OrderDetailLot.GUIDINVLotSerial
                    PicklistDetailLot.QtyPicked = OrderDetailLot.Quantity
                    PicklistDetailLot.WeightPicked = OrderDetailLot.Weight
                    PicklistDetailLot.LengthPicked = OrderDetailLot.Length
                    PicklistDetailLot.QtyToPick = OrderDetailLot.Quantity
                Next
                ' Either value may be Nothing when the bucket never received one.
                PicklistDetail.QtyPicked = LocationQty.QtyPicked
                PicklistDetail.QtyToPick = LocationQty.QtyToPick
            Next
        Next
        ' The order-detail, product and order tables are passed as Nothing, so Init queries them
        ' from the GUIDs in the new details. The shipment table is loaded only if the row counts
        ' as in the database.
        CreatePicklist = New Picklist(Session, Picklist.DataRow, _
                    PicklistTable, _
                    PicklistOrderTable, _
                    PicklistDetailTable, _
                    PicklistDetailLotTable, _
                    Nothing, _
                    Nothing, _
                    Nothing, _
                    Nothing)
        ' The route is computed only once all details are wrapped and in the collection.
        CreatePicklist.Details.ComputeRoute()
    End Function

#End Region

    Public ReadOnly Property Length() As Nullable(Of Decimal)
        Get
            Return m_DataRow.Length
        End Get
    End Property

    Public Sub SetLength(Value As Nullable(Of Decimal))
        m_DataRow.Length = Value
    End Sub

    ''' <summary>
    ''' The interface exposes Length as Object, while the public property keeps the nullable
    ''' decimal.
    ''' </summary>
    Private ReadOnly Property LengthIPicklist() As Object Implements ACCTivateAppInterfaces.IPicklist.Length
        Get
            Return m_DataRow.Length
        End Get
    End Property

    Public ReadOnly Property LengthUnit() As String
        Get
            Return m_DataRow.LengthUnit
        End Get
    End Property

    Public Sub SetLengthUnit(Value As String)
        m_DataRow.LengthUnit = Value
    End Sub
    ''' <summary>
    ''' Called to create and update picklists. 
    ''' </summary>
    ''' <param name="Session">Session</param>
    ''' <param name="GUIDOrders">Orders to be put on a picklist.</param>
    ''' <param name="Description">A description for the picklist.</param>
    ''' <param name="GroupPicklists">
    '''   False to create one picklist per order; True to put all 
    '''   orders on one picklist.
    ''' </param>
    ''' <returns>List of picklists</returns>
    Public Shared Function CreateAndUpdatePicklists(ByVal Session As Session, _
                                                    ByVal GUIDOrders As IEnumerable(Of Guid), _
                                                    ByVal Description As String, _
                                                    ByVal GroupPicklists As Boolean) As List(Of Picklist)

        ' A single list is reused; in the per-order branch it is cleared before each order.
        Dim Orders As New List(Of Guid)
        Dim Picklists As New List(Of Picklist)

        ' Grouping passes all orders in one call, which still yields one picklist per warehouse.
        ' Otherwise each order gets its own call and therefore its own picklists.
        If GroupPicklists Then
            For Each GUIDOrder In GUIDOrders
                Orders.Add(GUIDOrder)
            Next
            Dim CreatedPicklists = CreatePicklists(Session, Orders, Description)
            If CreatedPicklists IsNot Nothing Then
                For i = 0 To CreatedPicklists.Count - 1
                    ' Each picklist is saved before the next CreatePicklists call runs. The next
                    ' query then sees these rows in its subqueries and will not put the same order
                    ' lines on a second picklist.
                    CreatedPicklists(i).Update()
                Next
                Picklists.AddRange(CreatedPicklists)
            End If
        Else
            For Each GUIDOrder In GUIDOrders
                ' Clear then Add, so each call sees exactly one order.
                Orders.Clear()
                Orders.Add(GUIDOrder)
                Dim CreatedPicklists = CreatePicklists(Session, Orders, Description)
                If CreatedPicklists IsNot Nothing Then
                    For i = 0 To CreatedPicklists.Count - 1
                        CreatedPicklists(i).Update()
                    Next
                    Picklists.AddRange(CreatedPicklists)
                End If
            Next
        End If

        Return Picklists

    End Function

    ''' <summary>
    ''' Called when orders are being added to a picklist.
    ''' </summary>
    ''' <returns>List of picklists created</returns>
    Public Shared Function CreatePicklists(ByVal Session As Session, _
                                           ByVal GUIDOrders As List(Of Guid), _
                                           ByVal Description As String) As List(Of Picklist)

        ' Starts empty, but the method returns Nothing rather than this empty list when no line
        ' qualifies.
        Dim Picklists As New List(Of Picklist)

        ' Here we build a query that selects order information needed to pick them.
        Dim GUIDOrdersSplit As String = Join(GUIDOrders.Map(Of String)(AddressOf ToStringGuid).Map(Of String)(Function(X As String) DBQuote(X, False)), ", ")
        ' Selects the lines that can be picked. The warehouse must allow picklists, the order must
        ' have no hold, must not be type C or Q and must have status S, and the line must be a
        ' product line with a warehouse and an inventory product. It also must not already sit on
        ' a Ready-to-Pick picklist of the same order, and its QtyScheduled must exceed the
        ' QtyToPick on open, uninvoiced picklists. Weight and length are returned as line totals.
        Dim Query As String = _
            "SELECT o.GUIDOrder, o.OrderNumber, od.GUIDOrderDetail, " & _
            "od.GUIDProduct, od.QtyScheduled, " & _
            "od.LineType, od.GUIDWarehouse, od.GUIDWHLocation, " & _
            "od.[Weight] * od.QtyScheduled AS [Weight], od.[Length] * od.QtyScheduled AS [Length], " & _
            "od.InventoryControlType " & _
            "FROM tbOrders o " & _
            "INNER JOIN tbOrderDetail od " & _
            "ON od.GUIDOrder = o.GUIDOrder " & _
            "INNER JOIN tbWarehouse w " & _
            "ON w.GUIDWarehouse = od.GUIDWarehouse " & _
            "AND w.AllowPicklists <> 0 " & _
            "INNER JOIN OrderManagementSummary oms " & _
            "ON oms.GUIDOrder = o.GUIDOrder AND oms.HoldStatus = '' " & _
            "LEFT JOIN tbProduct p " & _
            "ON p.GUIDProduct = od.GUIDProduct " & _
            "LEFT JOIN tbOrderDetail pod " & _
            "ON pod.GUIDOrderDetail = od.GUIDParentOrderDetail " & _
            "WHERE o.GUIDOrder IN (" & GUIDOrdersSplit & ") " & _
            "AND NOT od.GUIDOrderDetail IN (" & _
                "SELECT pld.GUIDOrderDetail " & _
                " FROM tbPicklistDetail pld " & _
                " INNER JOIN tbPicklist pl ON pl.GUIDPicklist = pld.GUIDPicklist " & _
                " INNER JOIN tbPicklistOrder plo ON plo.GUIDPicklist = pl.GUIDPicklist " & _
                " WHERE NOT pl.GUIDWarehouse IS NULL " & _
                "AND pl.PicklistStatus = '" & Status.ReadyToPick & "' " & _
                "AND plo.GUIDOrder = o.GUIDOrder" & _
                ") " & _
            "AND NOT o.Type IN ('C', 'Q') " & _
            "AND o.OrderStatus IN ('S') " & _
            "AND NOT od.GUIDWarehouse IS NULL " & _
            "AND NOT od.GUIDProduct IS NULL " & _
            "AND od.LineType IN ('P') " & _
            "AND od.QtyScheduled - COALESCE((SELECT SUM(COALESCE(pld.QtyToPick, 0)) " & _
                "FROM tbPicklistDetail pld " & _
                "INNER JOIN tbPicklist pl " & _
                "ON pl.GUIDPicklist = pld.GUIDPicklist " & _
                "INNER JOIN tbPicklistOrder plo " & _
                "ON plo.GUIDPicklist = pl.GUIDPicklist " & _
                "AND plo.GUIDOrder = o.GUIDOrder " & _
                "LEFT JOIN tbInvoice i ON i.GUIDInvoice = plo.GUIDInvoice " & _
                "WHERE pld.GUIDOrderDetail = od.GUIDOrderDetail " & _
                "AND NOT pl.PicklistStatus IN ('X') " & _
                "AND plo.GUIDInvoice IS NULL " & _
                "AND COALESCE(i.Type, '') <> 'R'), 0) > 0 " & _
            "AND p.MaintainInventoryType IN (1) " & _
            "AND COALESCE(p.AssemblyType, '') " & _
            "IN ('A', 'C', 'V', ' ')"

        ' The returned QtyScheduled is the full scheduled amount of the line, not what remains
        ' after other picklists.
        Dim Details As DataTable = Session.Connections.ReturnDataTable(Query, "Details", False)

        ' Returns Nothing rather than an empty list, which is why every caller tests the result
        ' for Nothing.
        If Details.Rows.Count = 0 Then Return Nothing

        ' We put picklists together based on Warehouse so multiple warehouse picks on the 
        ' same order will still end up on separate picklists.
        Dim DetailsByGUIDWarehouse As New DataView(Details, "", "GUIDWarehouse", DataViewRowState.CurrentRows)
        ' Used only to find an OrderNumber for a GUIDOrder when sorting and building descriptions.
        Dim DetailsByGUIDOrder As New DataView(Details, "", "GUIDOrder", DataViewRowState.CurrentRows)

        ' Query for lots to apply to orders
        Query = "SELECT * FROM tbOrderDetailLot " & _
                "WHERE GUIDOrderDetail IN " & _
                "(SELECT GUIDOrderDetail " & _
                " FROM tbOrderDetail " & _
                " WHERE GUIDOrder IN (" & GUIDOrdersSplit & ")) " & _
                "AND GUIDInvoiceDetail IS NULL"
        ' Only lots not yet tied to an invoice detail are loaded, so invoiced lots are never put
        ' on a new picklist.
        Dim Lots As DataTable = Session.Connections.ReturnDataTable(Query, "Lots", False)
        Dim LotsByGUIDOrderDetail As New DataView(Lots, "", "GUIDOrderDetail", DataViewRowState.CurrentRows)

        ' Get orders and warehouses represented
        Dim AllGUIDOrders As List(Of Guid) = Details.UniqueValues(Of Guid)("GUIDOrder")
        AllGUIDOrders.Sort(Function(GUIDOrder1 As Guid, GUIDOrder2 As Guid) _
                         NaturalStringComparison(CStr2(DetailsByGUIDOrder.FindDataRows(GUIDOrder1)(0)("OrderNumber")), _
                                         CStr2(DetailsByGUIDOrder.FindDataRows(GUIDOrder2)(0)("OrderNumber"))))
        ' One picklist per warehouse, so an order whose lines use two warehouses ends up on two
        ' picklists.
        Dim GUIDWarehouses As List(Of Guid) = Details.UniqueValues(Of Guid)("GUIDWarehouse")

        ' We have to make this distinction on GUIDWarehouse in order to generate correct location information.
        For Each GUIDWarehouse As Guid In GUIDWarehouses

            ' The orders with lines in this warehouse, without duplicates, sorted by order number
            ' so picklist order Sequence follows it.
            Dim WarehouseGUIDOrders As New List(Of Guid)
            For Each PickRow As DataRow In DetailsByGUIDWarehouse.FindDataRows(GUIDWarehouse)
                Dim GUIDOrder As Guid = ToGuid(PickRow("GUIDOrder"))
                If Not WarehouseGUIDOrders.Contains(GUIDOrder) Then WarehouseGUIDOrders.Add(GUIDOrder)
            Next
            WarehouseGUIDOrders.Sort(Function(X As Guid, Y As Guid) _
                             NaturalStringComparison(CStr2(DetailsByGUIDOrder.FindDataRows(X)(0)("OrderNumber")), _
                                             CStr2(DetailsByGUIDOrder.FindDataRows(Y)(0)("OrderNumber"))))

            ' With no description given, the picklist is described by its order numbers joined
            ' with ", ". CreatePicklist keeps only the first 30 characters.
            Dim PicklistDescription As String = ""
            If Description = "" Then
                For Each GUIDOrder In WarehouseGUIDOrders
                    With DetailsByGUIDOrder.FindDataRows(GUIDOrder)(0)
                        PicklistDescription = _
                            If(PicklistDescription = "", "", PicklistDescription & ", ") & _
                            CStr2(.Item("OrderNumber"))
                    End With
                Next
            End If

            ' The full by-warehouse view is passed in, and CreatePicklist selects this warehouse's
            ' rows from it.
            Dim Picklist As Picklist = CreatePicklist(Session, _
                GUIDWarehouse, _
                DetailsByGUIDWarehouse, _
                LotsByGUIDOrderDetail, _
                WarehouseGUIDOrders, _
                If(Description <> "", Description, PicklistDescription))

            ' A warehouse for which CreatePicklist returns Nothing adds no entry.
            If Picklist IsNot Nothing Then Picklists.Add(Picklist)

        Next

        Return Picklists

    End Function

    Public Sub Cancel()
        ' Goes through the PicklistStatus setter. Validation only runs for "C", so cancelling
        ' always succeeds.
        PicklistStatus = Status.Cancelled
    End Sub

    ''' <summary>
    '''   We delete items from the picklist when we deallocate order details.
    ''' </summary>
    ''' <remarks>
    '''   <para>
    '''     When picking tickets are generated at the beginning of the picking 
    '''     process any existing lot/serial number information is used to generate 
    '''     line items and quantities. during that operation, the GUIDInvoiceDetail 
    '''     is set for each lot selection line. in order to flag those GUIDInvoiceDetail 
    '''     values when printing invoices (or invoice packing slips), we must make 
    '''     sure that the GUIDInvoiceDetail for Picklist Lots is cleared out when Order 
    '''     Detail Lots becaome deallocated.
    '''   </para>
    '''   <para>
    '''     Clearing out the GUIDInvoiceDetail value actually allows for the ability 
    '''     to reprint a picking list after an order has partially built to reflect 
    '''     the picking lot remaining to be done.
    '''   </para>
    ''' </remarks>
    Public Sub DeleteOrder(ByVal GUIDOrder As String)
        ' All DeleteOrder and DeleteOrders overloads end in the Dictionary version, converting
        ' strings to Guid on the way.
        DeleteOrders(New String() {GUIDOrder})
    End Sub
    Public Sub DeleteOrder(ByVal GUIDOrder As Guid)
        DeleteOrders(New Guid() {GUIDOrder})
    End Sub
    Public Sub DeleteOrders(ByRef GUIDOrders() As String)
        DeleteOrders(GUIDOrders.Map(Of Guid)(Function(X As String) ToGuid(X)))
    End Sub
    Public Sub DeleteOrders(ByRef GUIDOrders() As Guid)
        ' ToDictionary keys each GUID to itself and throws on a repeated GUID, so the array must
        ' not contain duplicates.
        DeleteOrders(GUIDOrders.ToDictionary(Function(X As Guid) X))
    End Sub
    ''' <summary>
    ''' Deallocates picklist entries corresponding to order details that were
    ''' previously part of this picklist.
    ''' </summary>
    ''' <remarks>
    ''' It can be the case that after deallocating order details associated with this
    ''' picklist, there are no longer any order details picks.
    ''' </remarks>
    Public Sub DeleteOrders(ByVal GUIDOrders As Dictionary(Of Guid, Guid))
        ' First we build up a list of Lines to be deleted.
        ' We delete them in a separate pass because iterating over a collection that is
        ' being modified will result in unexpected behavior.
        Dim OrdersToDelete As New List(Of PicklistOrder)
        ' Matches are collected first and deleted in a second pass, so the Orders collection is
        ' not changed while it is being enumerated.
        For Each Order In Orders
            Dim GUIDOrder As Guid = ToGuid(Order.GUIDOrder)
            ' If one of the GUIDOrders being deleted form this picklist, append it
            ' to the list to be deleted.
            If GUIDOrders.ContainsKey(GUIDOrder) Then
                OrdersToDelete.Add(Order)
            End If
        Next
        ' If we are going to delete all orders on this picklist then just cancel.
        If OrdersToDelete.Count = Orders.Count Then
            Cancel()
            Return
        End If
        For Each Order In OrdersToDelete
            Order.Delete()
        Next
    End Sub

    Public Shared Sub CancelPicklistsForOrdersGenerateUpdateStatements(ByVal Session As Session, _
                                                            ByRef OrderPKs() As String, _
                                                            ByVal ByGUID As Boolean, _
                                                            ByVal CancelEntirePicklist As Boolean, _
                                                            ByVal Statements As ArrayList)
        ' With no keys, nothing is queried and no statements are added.
        If OrderPKs Is Nothing OrElse OrderPKs.Length = 0 Then Return

        Dim GUIDOrders() As Guid
        ' Keys are either GUID strings or order numbers. Order numbers are turned into GUIDs by a
        ' query, and numbers that match no order are dropped.
        If ByGUID Then
            GUIDOrders = OrderPKs.Map(Of Guid)(Function(X As String) ToGuid(X))
        Else
            Dim Query As String = _
                "SELECT GUIDOrder " & _
                "FROM tbOrders " & _
                "WHERE OrderNumber IN (" & _
                    Join(OrderPKs.Map(Of String)(Function(X As String) _
                                                    DBQuote(X, True)), ",") & ")"
            Dim tbOrders As DataTable = Session.Connections.ReturnDataTable(Query, "tbOrders", False)
            GUIDOrders = tbOrders.UniqueValues(Of Guid)("GUIDOrder").ToArray()
        End If

        Dim GUIDOrdersSL As String = Join(GUIDOrders.Map(Of String)( _
                                                Function(X As Guid) DBQuote(ToStringGuid(X), True)), ",")
        Dim Query2 As String = "SELECT pl.GUIDPicklist " & _
                "FROM tbPicklist pl " & _
                "INNER JOIN tbPicklistOrder plo " & _
                "ON plo.GUIDPicklist = pl.GUIDPicklist " & _
                "WHERE plo.GUIDOrder IN (" & GUIDOrdersSL & ")"
        ' Every picklist that holds at least one of the orders, whatever its status.
        Dim tbPicklist As DataTable = Session.Connections.ReturnDataTable(Query2, "tbPicklist", False)

        Dim GUIDOrdersDictionary As Dictionary(Of Guid, Guid) = GUIDOrders.ToDictionary(Function(X As Guid) X)

        Dim GUIDPicklistsMaybe As New List(Of Guid)
        For Each rowPicklist As DataRow In tbPicklist.Rows
            Dim GUIDPicklist As Guid = ToGuid(rowPicklist("GUIDPicklist"))
            ' Each picklist is loaded afresh from the database through the loading constructor.
            Dim Picklist As New Picklist(Session, GUIDPicklist)
            If CancelEntirePicklist Then
                ' Cancel picklist.
                Picklist.Cancel()
            Else
                ' Delete orders entries from this picklist.
                Picklist.DeleteOrders(GUIDOrdersDictionary)
                ' Kept for the final statement, which may move partially invoiced picklists to
                ' invoiced.
                GUIDPicklistsMaybe.Add(GUIDPicklist)
            End If
            ' Even if we have not cancelled the whole picklist this will
            ' result in missing locations in some cases so we have to call
            ' validate picks which will clear the missing locations flag.
            Picklist.GenerateUpdateStatements(Statements)
        Next

        ' Only when orders were removed rather than whole picklists cancelled can a partially
        ' invoiced picklist end up with no open uninvoiced orders. This statement then sets those
        ' picklists to invoiced.
        If Not CancelEntirePicklist Then
            ' Partially invoiced picklists that no longer have any uninvoiced
            ' orders become invoiced.
            Dim GUIDPicklistsMaybeSL As String = _
                Join(GUIDPicklistsMaybe.Map(Of String)( _
                                Function(X As Guid) DBQuote(ToStringGuid(X), False)), ",")
            ' No picklists were trimmed, so no statement is added.
            If GUIDPicklistsMaybeSL <> "" Then
                Statements.Add(New SqlClient.SqlCommand("UPDATE tbPicklist " & _
                        "SET PicklistStatus = '" & Status.Invoiced & "' " & _
                        "WHERE GUIDPicklist IN ( " & _
                          " SELECT GUIDPicklist " & _
                          " FROM tbPicklist pl " & _
                          " WHERE GUIDPicklist IN (" & GUIDPicklistsMaybeSL & ") " & _
                          " AND PicklistStatus = '" & Status.PartiallyInvoiced & "' " & _
                          " AND (SELECT COUNT(*) " & _
                               "FROM PicklistOrder po " & _
                               "WHERE po.GUIDPicklist = pl.GUIDPicklist " & _
                               "AND GUIDInvoice IS NULL " & _
                               "AND NOT OrderStatus IN ('X')) = 0)"))
            End If
        End If
    End Sub

    Public Property Log() As Log
        Get
            Log = m_Log
        End Get
        Set(ByVal Value As Log)
            m_Log = Value
        End Set
    End Property

    Public ReadOnly Property Orders() As PicklistOrders
        Get
            Orders = m_Orders
        End Get
    End Property
    Public ReadOnly Property Details() As PicklistDetails
        Get
            Details = m_Details
        End Get
    End Property
    Private ReadOnly Property Orders1() As ACCTivateAppInterfaces.IPicklistOrders _
            Implements ACCTivateAppInterfaces.IPicklist.Orders
        Get
            Return m_Orders
        End Get
    End Property

    Private ReadOnly Property Details1() As ACCTivateAppInterfaces.IPicklistDetails _
            Implements ACCTivateAppInterfaces.IPicklist.Details
        Get
            Return m_Details
        End Get
    End Property
    Public ReadOnly Property HasCatchweightDetails() As Boolean
        Get
            ' Computed on first read, and the scan stops at the first catchweight detail. The
            ' three priced-by and variable flags below follow the same pattern.
            If m_HasCatchweightDetails Is Nothing Then
                m_HasCatchweightDetails = False
                For Each Detail In Details
                    If Detail.IsCatchweight Then
                        m_HasCatchweightDetails = True
                        Exit For
                    End If
                Next
            End If
            Return m_HasCatchweightDetails
        End Get
    End Property
    Public ReadOnly Property HasPricedByWeightDetails() As Boolean
        Get
            If m_HasPricedByWeightDetails Is Nothing Then
                m_HasPricedByWeightDetails = False
                For Each Detail In Details
                    If Detail.PricedByWeight Then
                        m_HasPricedByWeightDetails = True
                        Exit For
                    End If
                Next
            End If
            Return m_HasPricedByWeightDetails
        End Get
    End Property
    Public ReadOnly Property HasPricedByLengthDetails() As Boolean
        Get
            If m_HasPricedByLengthDetails Is Nothing Then
                m_HasPricedByLengthDetails = False
                For Each Detail In Details
                    If Detail.PricedByLength Then
                        m_HasPricedByLengthDetails = True
                        Exit For
                    End If
                Next
            End If
            Return m_HasPricedByLengthDetails
        End Get
    End Property

    Public ReadOnly Property HasVariableWeightDetails() As Boolean
        Get
            If m_HasVariableWeightDetails Is Nothing Then
                m_HasVariableWeightDetails = False
                For Each Detail In Details
                    If Detail.VariableWeight Then
                        m_HasVariableWeightDetails = True
                        Exit For
                    End If
                Next
            End If
            Return m_HasVariableWeightDetails
        End Get
    End Property
    Public ReadOnly Property HasVariableLengthDetails() As Boolean
        Get
            If m_HasVariableLengthDetails Is Nothing Then
                m_HasVariableLengthDetails = False
                For Each Detail In Details
                    If Detail.VariableLength Then
                        m_HasVariableLengthDetails = True
                        Exit For
                    End If
                Next
            End If
            Return m_HasVariableLengthDetails
        End Get
    End Property
    Private Function PicklistExistsCmd() As SqlClient.SqlCommand
        ' Passed to GetNextNumber to test whether a candidate PicklistID is taken by another
        ' picklist. This picklist's own row is excluded, and the Number parameter is added without
        ' a value.
        PicklistExistsCmd = New SqlClient.SqlCommand
        PicklistExistsCmd.CommandText = _
                "SELECT @rCount=COUNT(*) " & _
                "FROM tbPicklist " & _
                "WHERE PicklistID=@Number " & _
                "AND GUIDPicklist<>@GUIDPicklist"
        PicklistExistsCmd.Parameters.Add("rCount", SqlDbType.Int).Direction = ParameterDirection.Output
        PicklistExistsCmd.Parameters.Add("Number", SqlDbType.VarChar)
        PicklistExistsCmd.Parameters.Add("GUIDPicklist", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(GUIDPicklist)
    End Function

    ''' <summary>
    ''' Appends, without executing, every statement needed to save this picklist. Order: header,
    ''' orders, details, lot serials, then sales-order sync when the picklist becomes Picked, then
    ''' order workflow-status updates. Update is the caller that executes them.
    ''' </summary>
    Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements

        ' A number is taken only on the first save, when PicklistID is still empty.
        If m_DataRow.PicklistID = "" Then
            m_DataRow.PicklistID = GetNextNumber(m_Session, "Picklist", True, PicklistExistsCmd())
        End If


        m_DataRow.UpdatedBy = Session.User.LogonID
        m_DataRow.UpdatedDate = Now

        ' The header statement is added first, so the order and detail statements follow it in the
        ' list.
        Statements.Add(m_DataRow.GenerateUpdateStatement(False))

        m_Orders.GenerateUpdateStatements(Statements)
        m_Details.GenerateUpdateStatements(Statements)
        m_INVLotSerials.GenerateUpdateStatements(Statements)

        ' First determine whether we will convert prices to inventory based on what we know
        ' at the beginning only.
        If m_DataRow.InDatabase AndAlso m_DataRow.PicklistStatus = Status.Picked AndAlso _
            Common.IsIn(CStr2(m_DataRow.DataRow("PicklistStatus", DataRowVersion.Original)), Status.ReadyToPick, Status.BeingPicked) Then
            ' Make sure the all relevant sales order info is in sync with Picklist info.
            For Each PicklistOrder In m_Orders
                ' This block runs only for a saved picklist whose status moves to Picked from
                ' Ready to Pick or Being Picked, comparing against the row's original version.
                ' Each order's sales order is then loaded so it can be brought in line with what
                ' was picked.
                Dim SalesOrder As New SalesOrder(m_Session, PicklistOrder.GUIDOrder, True)
                ' Collects each GUIDOrderDetail once, even when Split produced several details for
                ' it. Details that belong to another order find no SalesOrderDetail below and are
                ' skipped.
                Dim GUIDOrderDetailDictionary As New Dictionary(Of Guid, Boolean)
                For Each PicklistDetail In m_Details
                    If Not GUIDOrderDetailDictionary.ContainsKey(ToGuid(PicklistDetail.GUIDOrderDetail)) Then
                        GUIDOrderDetailDictionary.Add(ToGuid(PicklistDetail.GUIDOrderDetail), True)
                    End If
                Next
                For Each GUIDOrderDetail In GUIDOrderDetailDictionary.Keys
                    Dim SalesOrderDetail As SalesOrderDetail = SalesOrder.SalesOrderDetails.FindByGUIDOrderDetail(GUIDOrderDetail)
                    If SalesOrderDetail IsNot Nothing Then
                        Dim OrderDetails As List(Of PicklistDetail) = Details.GetByGUIDOrderDetail(ToStringGuid(GUIDOrderDetail))
                        ' Adds nullable values: a missing Y adds nothing, and a missing X counts
                        ' as 0 once Y has a value. For example, (Nothing, 3) gives 3 and (2,
                        ' Nothing) gives 2, while all Nothing stays Nothing.
                        Dim Sum As Func(Of Decimal?, Decimal?, Decimal?) = _
                            Function(X As Decimal?, Y As Decimal?) If(Y.HasValue, If(X.HasValue, X, 0D) + Y.Value, X)
                        ' Scheduled quantity becomes the total picked across all details of the
                        ' line, for example 4 + 6 = 10. When nothing was picked the total is 0.
                        SalesOrderDetail.QtyScheduled = OrderDetails.Map(Function(X As PicklistDetail) X.QtyPicked).Reduce(Sum).GetValueOrDefault()
                        ' Sum implicitly converts nothing to 0
                        SalesOrderDetail.Weight = OrderDetails.Map(Of Decimal?)(AddressOf WeightPerStockingUnit).Reduce(Sum)
                        ' Weight and Length receive the sum of each detail's per-unit value.
                        ' Details with nothing picked contribute nothing, and if none contribute
                        ' the value stays Nothing.
                        SalesOrderDetail.Length = OrderDetails.Map(Of Decimal?)(AddressOf LengthPerStockingUnit).Reduce(Sum)
                        ' Remove SalesOrderDetailLots that are associated from this sales order
                        ' detail that have not yet been invoiced.
                        Dim LotsToDelete As New List(Of SalesOrderDetailLot)
                        ' Only lots with no invoice detail are replaced; invoiced lots are kept.
                        ' They are collected first so the collection is not changed during
                        ' enumeration.
                        For Each SalesOrderDetailLot In SalesOrderDetail.SalesOrderDetailLots
                            If SalesOrderDetailLot.GUIDInvoiceDetail = "" Then
                                LotsToDelete.Add(SalesOrderDetailLot)
                            End If
                        Next
                        For Each SalesOrderDetailLot In LotsToDelete
                            SalesOrderDetailLot.Delete()
                        Next
                        ' New sales-order lots are rebuilt from the picklist lots, taking location
                        ' from the picklist detail they sit under.
                        For Each OrderDetail In OrderDetails
                            For Each OrderDetailLot In OrderDetail.Lots
                                Dim SalesOrderDetailLot As SalesOrderDetailLot = SalesOrderDetail.CreateSalesOrderDetailLot()
                                SalesOrderDetailLot.GUIDINVLotSerial = OrderDetailLot.GUIDINVLotSerial
                                SalesOrderDetailLot.Quantity = OrderDetailLot.QtyPicked.GetValueOrDefault()
                                SalesOrderDetailLot.Weight = OrderDetailLot.WeightPicked
                                SalesOrderDetailLot.Length = OrderDetailLot.LengthPicked
                                SalesOrderDetailLot.SetLocation(OrderDetail.GUIDWHLocation, OrderDetail.Location)
                            Next
                        Next
                    End If
                Next
                ' The sales order's statements follow the picklist's own in the list.
                SalesOrder.GenerateUpdateStatements(Statements)
            Next
        End If

        ' Second determine whether we are modifying more than just lines. If we are modifying 
        '  more than just lines, then we should assume that we are removing details that were 
        '  previously passed to the invoice when being updated. We do not want to pass these 
        '  to the invoice as a negative value.

        Dim QtiesModified As Boolean = False
        ' Only a saved picklist is checked. The flag turns True at the first detail or lot row in
        ' Modified state; added rows do not count. The inner Exit For leaves only the lot loop,
        ' hence the check at the end.
        If InDatabase Then
            For Each PicklistDetail In Details
                ' If there are any direct modifications to the picklist detail then we know that it is ok 
                ' to create credits for any order details that have not had their quantities reduced to 0.
                With PicklistDetail.DataRow.DataRow
                    If .RowState = DataRowState.Modified Then
                        QtiesModified = True
                        Exit For
                    End If
                End With
                For Each PicklistDetailLot In PicklistDetail.Lots
                    With PicklistDetailLot.m_DataRow.DataRow
                        If .RowState = DataRowState.Modified Then
                            QtiesModified = True
                            Exit For
                        End If
                    End With
                Next
                If QtiesModified Then Exit For
            Next
        End If

        ' Here instead we pass the code that updates OrderLastStatus.
        Dim StatusModified As Boolean = m_DataRow.DataRow.Modified(m_DataRow.DataRow.Table.Columns("PicklistStatus"))
        ' The resulting SQL refers to @GUIDPicklist, which is why it is prefixed below with a
        ' declaration that sets it to this picklist.
        Dim SQL = GetUpdateGUIDOrderWorkFlowStatusSQL(Me.Session, m_DataRow.InDatabase, QtiesModified, StatusModified, _
                                                                                    m_DataRow.PicklistStatus)

        If SQL <> "" Then
            Statements.Add(New SqlClient.SqlCommand(" DECLARE @GUIDPicklist UNIQUEIDENTIFIER SELECT @GUIDPicklist = " & DBQuote(GUIDPicklist, False) & SQL))
        End If

        ' We have to add code here to remove Order Picklists which have been marked for deletion.
        If Orders.MarkedForDeletion.Count > 0 Then
            ' For each order taken off the picklist, two guarded statements run. An order whose
            ' workflow code is 'B' goes back to ReadyToPickGUID if no other 'B' picklist holds it.
            ' One at 'R' goes to PickOnHoldGUID if no other 'O' or 'B' picklist holds it.
            For Each PicklistOrder In Orders.MarkedForDeletion
                ' Both @GUIDPicklist and @GUIDOrder are declared, because CountPicklistsForOrder's
                ' subquery uses both.
                Dim SQL2 As String = " DECLARE @GUIDPicklist UNIQUEIDENTIFIER SELECT @GUIDPicklist = " & DBQuote(GUIDPicklist, False) & _
                    " DECLARE @GUIDOrder UNIQUEIDENTIFIER SELECT @GUIDOrder = " & DBQuote(ToStringGuid(PicklistOrder.DataRow.DataRow.Value(Of Guid)("GUIDOrder")), False)
                Dim Where = "NOT OrderStatus IN ('X', 'C') AND GUIDOrder = @GUIDOrder AND " & _
                    "(SELECT WorkFlowStatus FROM tbOrderWorkFlowStatus WHERE GUIDOrderWorkFlowStatus = tbOrders.GUIDOrderWorkFlowStatus) = 'B' AND " & _
                    CountPicklistsForOrder("'B'") & " = 0"
                Dim Statement = SQL2 & SalesOrder.GetUpdateGUIDOrderWorkFlowStatusSQL(Me.Session, ReadyToPickGUID, Where)
                Statements.Add(New SqlClient.SqlCommand(Statement))
                Where = "NOT OrderStatus IN ('X', 'C') AND GUIDOrder = @GUIDOrder AND " & _
                    "(SELECT WorkFlowStatus FROM tbOrderWorkFlowStatus WHERE GUIDOrderWorkFlowStatus = tbOrders.GUIDOrderWorkFlowStatus) = 'R' AND " & _
                    CountPicklistsForOrder("'O', 'B'") & " = 0"
                Statement = SQL2 & SalesOrder.GetUpdateGUIDOrderWorkFlowStatusSQL(Me.Session, PickOnHoldGUID, Where)
                Statements.Add(New SqlClient.SqlCommand(Statement))
            Next
        End If

    End Sub

    Protected Shared Function WeightPerStockingUnit(ByVal Detail As PicklistDetail) As Decimal?
        ' Per-unit weight for one detail. For example, WeightPicked 12 with QtyPicked 4 gives 3.
        ' Without WeightPicked it falls back to Weight divided by QtyToPick, and nothing picked
        ' gives Nothing.
        If Detail.QtyPicked.GetValueOrDefault() = 0D Then
            Return Nothing ' We do not need to set the weight for quantities picked equal to 0.
        ElseIf Detail.WeightPicked IsNot Nothing Then
            Return Detail.WeightPicked / Detail.QtyPicked
        ElseIf CBool(Detail.QtyToPick.GetValueOrDefault()) Then
            ' This case would exist only when there are no lots and an override of the qty to pick
            ' has been made. This is always the case when converting a sales order to a picklist.
            Return Detail.Weight / Detail.QtyToPick
        Else
            ' We can get here if creating a new picklist detail (copy) object.
            Return Nothing
        End If
    End Function

    Protected Shared Function LengthPerStockingUnit(ByVal Detail As PicklistDetail) As Decimal?
        ' Same rules as WeightPerStockingUnit, using LengthPicked, Length and QtyToPick.
        If Detail.QtyPicked.GetValueOrDefault() = 0D Then
            Return Nothing ' We do not need to set the length for quantities picked equal to 0.
        ElseIf Detail.LengthPicked IsNot Nothing Then
            Return Detail.LengthPicked / Detail.QtyPicked
        ElseIf CBool(Detail.QtyToPick.GetValueOrDefault()) Then
            ' This case would exist only when there are no lots and an override of the qty to pick
            ' has been made. This is always the case when converting a sales order to a picklist.
            Return Detail.Length / Detail.QtyToPick
        Else
            ' We can get here if creating a new picklist detail (copy) object.
            Return Nothing
        End If
    End Function


    Protected Function CountPicklistsForOrder(ByVal PicklistStatusList As String) As String
        ' Returns SQL text, not a count. It needs @GUIDOrder and @GUIDPicklist declared, and
        ' leaves out the current picklist. The status list is inserted as given, so callers pass
        ' quoted codes such as "'O', 'B'".
        Return "(SELECT COUNT(*) " & _
        "FROM tbPicklistOrder plo2 " & _
        "INNER JOIN tbPicklist pl2 " & _
        "ON pl2.GUIDPicklist = plo2.GUIDPicklist " & _
        "WHERE plo2.GUIDOrder = @GUIDOrder " & _
        "AND pl2.PicklistStatus IN (" & PicklistStatusList & ") " & _
        "AND pl2.GUIDPicklist <> @GUIDPicklist)"
    End Function
    Public Shared Function GetUpdateGUIDOrderWorkFlowStatusSQL(ByVal Session As Session, _
                                             ByVal InDatabase As Boolean, _
                                             ByVal DetailsModified As Boolean, _
                                             ByVal StatusModified As Boolean, _
                                             ByVal PicklistStatus As String) As String

        ' The first matching branch wins, and "" is returned when none match. For example, a new
        ' Ready-to-Pick picklist has QtiesModified False (it is only computed for saved rows), so
        ' it takes the second branch.
        Dim OrderWorkFlowStatus As String = ""
        Dim WhereInList As String = ""
        Dim Where2 As String = ""

        If DetailsModified AndAlso PicklistStatus = Status.ReadyToPick Then
            ' If we have modified quantities on the picklist to which this picklist 
            ' detail belongs then we move all to pick in progress.

            OrderWorkFlowStatus = PickInProgressGUID
            ' Only orders whose workflow code is in this list, or which have no workflow status at
            ' all, are moved.
            WhereInList = "'R', 'H'"

        ElseIf Not InDatabase AndAlso PicklistStatus = Status.ReadyToPick Then
            ' If we are creating a brand new detail on a brand new picklist, then we want 
            ' to make sure that we let salespeople know that something is in the process
            ' of getting picked.

            OrderWorkFlowStatus = PickPendingGUID
            WhereInList = "'P', 'S', 'R', 'N'"

        ElseIf StatusModified AndAlso PicklistStatus = Status.BeingPicked Then
            ' If after modifying this picklist the status of it becomes pick in progress, then
            ' assume orders are pick in progress as well.

            OrderWorkFlowStatus = PickInProgressGUID
            WhereInList = "'R', 'H', 'P'"

        ElseIf StatusModified AndAlso (DetailsModified OrElse StatusModified) AndAlso PicklistStatus = Status.Picked Then
            ' If we have modified certain quantities and thus made the picklist complete
            ' then move all orders to picked.

            OrderWorkFlowStatus = PickedGUID
            WhereInList = "'R', 'I', 'D'"
            ' Leaves alone any order that is still on another non-cancelled, uninvoiced picklist.
            ' The plo alias refers to the outer subquery built at the end of this function.
            Where2 = " AND ( SELECT COUNT(*) " & _
                "FROM tbPicklistOrder plo2 " & _
                "INNER JOIN tbPicklist pl2 " & _
                "ON pl2.GUIDPicklist = plo2.GUIDPicklist " & _
                "WHERE plo2.GUIDOrder = plo.GUIDOrder " & _
                "AND NOT pl2.PicklistStatus IN ('X') " & _
                "AND plo2.GUIDInvoice IS NULL " & _
                "AND pl2.GUIDPicklist <> @GUIDPicklist) = 0"

        ElseIf StatusModified AndAlso (PicklistStatus = Status.Cancelled OrElse PicklistStatus = Status.OnHold) Then
            ' If we cancelled or held the picklist move all orders to on hold.

            OrderWorkFlowStatus = PickOnHoldGUID
            ' Cancelling or holding uses the same guard, so an order on another live picklist
            ' keeps its current workflow status.
            WhereInList = "'R', 'I', 'P', 'D'"
            Where2 = " AND ( SELECT COUNT(*) " & _
                "FROM tbPicklistOrder plo2 " & _
                "INNER JOIN tbPicklist pl2 " & _
                "ON pl2.GUIDPicklist = plo2.GUIDPicklist " & _
                "WHERE plo2.GUIDOrder = plo.GUIDOrder " & _
                "AND NOT pl2.PicklistStatus IN ('X') " & _
                "AND plo2.GUIDInvoice IS NULL " & _
                "AND pl2.GUIDPicklist <> @GUIDPicklist) = 0"
        End If

        ' The finished statement filters on the orders of @GUIDPicklist, so whoever runs it must
        ' declare that variable first, as GenerateUpdateStatements does.
        If OrderWorkFlowStatus <> "" Then
            Return SalesOrder.GetUpdateGUIDOrderWorkFlowStatusSQL(Session, OrderWorkFlowStatus, _
                "NOT OrderStatus IN ('X', 'C') " & _
                "AND GUIDOrder IN " & _
                "( SELECT plo.GUIDOrder " & _
                "FROM tbPicklistOrder plo " & _
                "INNER JOIN tbOrders o ON o.GUIDOrder = plo.GUIDOrder " & _
                "LEFT JOIN tbOrderWorkFlowStatus owfs ON owfs.GUIDOrderWorkFlowStatus = o.GUIDOrderWorkFlowStatus " & _
                "WHERE plo.GUIDPicklist = @GUIDPicklist " & _
                "AND (o.GUIDOrderWorkFlowStatus IS NULL OR owfs.WorkFlowStatus IN (" & WhereInList & "))" & _
                Where2 & ")")
        Else
            Return ""
        End If

    End Function

    Public Sub AcceptChanges()
        ' Marks the header, order and detail rows as saved. Update calls this only after the
        ' statements have executed.
        m_DataRow.AcceptChanges()
        m_Orders.AcceptChanges()
        m_Details.AcceptChanges()
    End Sub

    Public Sub Update() Implements IBusinessLogicObject.Update
        Dim Statements As New ArrayList
        ' If generating or executing throws, AcceptChanges is skipped and the pending changes stay
        ' on the rows.
        GenerateUpdateStatements(Statements)
        m_Session.Connections.ExecuteADODotNetCommands(Statements, True)
        AcceptChanges()
    End Sub

    Private Function QuoteGUID(ByVal Value As Guid) As String
        QuoteGUID = DBQuote(ToStringGuid(Value), False)
    End Function

    ''' <summary>
    ''' Runs a query on every call despite being a property. GetProductRow merges the result into
    ''' m_ProductTable.
    ''' </summary>
    Private ReadOnly Property GetProductTable(ByVal GUIDProducts() As Guid) As DataTable
        Get
            Dim Query As String = "SELECT GUIDProduct, ProductID, Description, " & _
                              "Unit, UPC, InventoryControlType, AssemblyType, " & _
                              "VariableWeight, VariableLength, " & _
                              "CASE WHEN ProductPicture IS NULL THEN 0 " & _
                              "ELSE 1 END AS [HasPicture] " & _
                            "FROM Product " & _
                            "WHERE GUIDProduct IN (" & Join(GUIDProducts.Map(Of String)(AddressOf QuoteGUID), ", ") & ")"
            Return m_Session.Connections.ReturnDataTable(Query, "Product", False)
        End Get
    End Property

    Private Function GetShipmentPicklistDetailTable(ByVal GUIDPicklist As Guid) As DataTable
        ' Only shipments whose status is not X are read, ordered by ShipmentNumberSort.
        Dim Query As String = "SELECT * " & _
                              "FROM ShipmentPicklistDetail " & _
                              "WHERE GUIDPicklist = " & _
                                    DBQuote(ToStringGuid(GUIDPicklist), True) & _
                              " AND NOT ShipmentStatus IN ('X') " & _
                              "ORDER BY ShipmentNumberSort"
        Return m_Session.Connections.ReturnDataTable(Query, "ShipmentPicklistDetail", False)
    End Function

    Friend ReadOnly Property GetProductRow(ByVal GUIDProduct As Guid) As DataRow
        Get
            ' A cache miss loads that one product and merges it into m_ProductTable; the sorted
            ' view then finds it. A GUID missing from the database still returns Nothing, and
            ' costs a query on every such call.
            Dim ProductRow = m_ProductByGUIDProduct.FindRow(GUIDProduct)
            If Not ProductRow Is Nothing Then
                Return ProductRow
            End If
            m_ProductTable.Merge(Me.GetProductTable(New Guid() {GUIDProduct}))
            Return m_ProductByGUIDProduct.FindRow(GUIDProduct)
        End Get
    End Property

    Private ReadOnly Property GetOrderTable(ByVal GUIDOrder() As Guid) As DataTable
        Get
            Dim Query As String = "SELECT * FROM Orders " & _
                                  "WHERE GUIDOrder IN (" & _
                                    Join(GUIDOrder.Map(Of String)(AddressOf QuoteGUID), ", ") & ")"
            Return m_Session.Connections.ReturnDataTable(Query, "Order", False)
        End Get
    End Property

    Private ReadOnly Property GetOrderDetailTable(ByVal GUIDOrderDetails() As Guid) As DataTable
        Get
            Dim Query As String = "SELECT * FROM tbOrderDetail " & _
                                    "WHERE GUIDOrderDetail IN (" & _
                                    Join(GUIDOrderDetails.Map(Of String)(AddressOf QuoteGUID), ", ") & ")"
            Return m_Session.Connections.ReturnDataTable(Query, "OrderDetail", False)
        End Get
    End Property

    Friend ReadOnly Property GetOrderRow(ByVal GUIDOrder As Guid) As DataRow
        Get
            ' Same look-up-then-load pattern as GetProductRow, for orders.
            Dim OrderRow = m_OrderByGUIDOrder.FindRow(GUIDOrder)
            If Not OrderRow Is Nothing Then
                Return OrderRow
            End If
            m_OrderTable.Merge(Me.GetOrderTable(New Guid() {GUIDOrder}))
            Return m_OrderByGUIDOrder.FindRow(GUIDOrder)
        End Get
    End Property

    Friend ReadOnly Property GetOrderDetailRow(ByVal GUIDOrderDetail As Guid) As DataRow
        Get
            ' Same look-up-then-load pattern as GetProductRow, for order details.
            Dim OrderDetailRow = m_OrderDetailByGUIDOrderDetail.FindRow(GUIDOrderDetail)
            If Not OrderDetailRow Is Nothing Then
                Return OrderDetailRow
            End If
            m_OrderDetailTable.Merge(Me.GetOrderDetailTable(New Guid() {GUIDOrderDetail}))
            Return m_OrderDetailByGUIDOrderDetail.FindRow(GUIDOrderDetail)
        End Get
    End Property

    Private ReadOnly Property CreatedDate1() As Object Implements ACCTivateAppInterfaces.IPicklist.CreatedDate
        Get
            CreatedDate1 = CreatedDate
        End Get
    End Property

    Public ReadOnly Property ShipmentPicklistDetailTable() As DataTable
        Get
            Return m_ShipmentPicklistDetailTable
        End Get
    End Property

    Public ReadOnly Property ShipmentPicklistDetailByGUIDPicklistDetail() As DataView
        Get
            Return m_ShipmentPicklistDetailByGUIDPicklistDetail
        End Get
    End Property

    Public Property Description() As String
        Get
            Description = m_DataRow.Description
        End Get
        Set(ByVal Value As String)
            m_DataRow.Description = Value
        End Set
    End Property

    Public ReadOnly Property GUIDPicklist() As String
        Get
            GUIDPicklist = m_DataRow.GUIDPicklist
        End Get
    End Property
    Public ReadOnly Property GUIDWarehouse() As String
        Get
            GUIDWarehouse = m_DataRow.GUIDWarehouse
        End Get
    End Property
    Public ReadOnly Property WarehouseID() As String
        Get
            ' Resolved through the company lookup on every read, not cached.
            WarehouseID = m_Session.Company.GetWarehouseIDFromGUIDWarehouse(GUIDWarehouse)
        End Get
    End Property

    ''' <summary>True if any quantities have been picked.</summary>
    Public ReadOnly Property IsPicked() As Boolean
        Get
            ' True at the first detail with a positive QtyPicked; otherwise the function value
            ' stays at its default of False.
            For Each D In Details
                If D.QtyPicked.HasValue AndAlso D.QtyPicked.Value > 0 Then
                    IsPicked = True
                    Exit Property
                End If
            Next
        End Get
    End Property

    Public ReadOnly Property HasMissingLocations() As Boolean
        Get
            If m_HasMissingLocations Is Nothing Then
                ' Locations are only required when the company uses multiple bin locations and the
                ' RequireLocations option is on; otherwise the flag is always False. Either result
                ' is cached until ClearMissingLocationsFlag.
                If m_Session.Company.IsMultipleBinLocationsEnabled AndAlso _
                m_Session.Company.GetOptionBool("Inventory", "RequireLocations") Then
                    For Each Detail In Details
                        If Detail.GUIDWHLocation = "" Then
                            m_HasMissingLocations = True
                            Return m_HasMissingLocations
                        End If
                    Next
                End If
                m_HasMissingLocations = False
            End If
            Return m_HasMissingLocations
        End Get
    End Property

    Public Function Validate() As String
        ' Returns the first problem found as a message, or "" when there is none. Missing
        ' locations are checked first (under the same options as HasMissingLocations), then lot
        ' numbers, then lot quantities.
        If m_Session.Company.IsMultipleBinLocationsEnabled AndAlso _
                m_Session.Company.GetOptionBool("Inventory", "RequireLocations") Then
            For Each Detail In Details
                If Detail.GUIDWHLocation = "" Then
                    Return "Line for product '" & Detail.ProductID & "' is missing a location"
                End If
            Next
        End If
        For Each Detail In Details
            For Each Lot In Detail.Lots
                If Lot.LotNumber = "" Then
                    Return (If(Detail.IsSerial, "Serial", "Lot")) & _
                            " number missing for product '" & Detail.ProductID & "'"
                End If
                If Lot.QtyPicked Is Nothing Then
                    Return "Qty picked missing for product '" & Detail.ProductID & _
                            "' " & If(Detail.IsSerial, "serial", "lot") & " number '" & Lot.LotNumber & "'"
                End If
            Next
        Next
        Return ""
    End Function

    Friend Sub ClearMissingLocationsFlag()
        m_HasMissingLocations = Nothing
    End Sub

    Public Property PicklistStatus() As String
        Get
            PicklistStatus = m_DataRow.PicklistStatus
        End Get
        Set(ByVal Value As String)
            ' The code is upper-cased first, so "c" and "C" behave the same. Setting the current
            ' status again does nothing.
            Value = UCase(Value)

            If m_DataRow.PicklistStatus <> Value Then

                ' "C" is Status.Picked. Moving to Picked requires Validate to pass; otherwise it
                ' throws and the status stays as it was.
                If Value = "C" Then

                    Dim Message As String = Validate()
                    If Message <> "" Then
                        Throw New ACCTivateException(Message)
                    End If

                End If
                m_DataRow.PicklistStatus = Value
            End If

        End Set
    End Property
    Public ReadOnly Property IsEditable() As Boolean
        Get
            ' Editing is allowed only while the picklist is ready to pick, being picked or on
            ' hold.
            Return Common.IsIn(PicklistStatus, Status.ReadyToPick, Status.BeingPicked, Status.OnHold)
        End Get
    End Property
    Public ReadOnly Property IsOpen() As Boolean
        Get
            ' Every status except Invoiced and Cancelled counts as open.
            Return Not Common.IsIn(PicklistStatus, Status.Invoiced, Status.Cancelled)
        End Get
    End Property
    Public Shared Function PicklistStatusToDescription(ByVal Status As String) As String
        Select Case Status
            Case Picklist.Status.ReadyToPick
                Return "Ready to Pick"
            Case Picklist.Status.BeingPicked
                Return "In Progress"
            Case Picklist.Status.OnHold
                Return "On Hold"
            Case Picklist.Status.Picked
                Return "Picked"
            Case Picklist.Status.PartiallyInvoiced
                Return "Partially Invoiced"
            Case Picklist.Status.Invoiced
                Return "Invoiced"
            Case Picklist.Status.Cancelled
                Return "Cancelled"
            ' Codes not listed in Status map to an empty description.
            Case Else
                Return ""
        End Select
    End Function
    Public ReadOnly Property StatusDescription() As String
        Get
            Return PicklistStatusToDescription(PicklistStatus)
        End Get
    End Property
    Public Property PicklistID() As String
        Get
            PicklistID = m_DataRow.PicklistID
        End Get
        Set(ByVal Value As String)
            m_DataRow.PicklistID = Value
        End Set
    End Property
    Public ReadOnly Property CreatedBy() As String
        Get
            Return m_DataRow.CreatedBy
        End Get
    End Property
    Public ReadOnly Property CreatedDate() As Nullable(Of DateTime)
        Get
            Return m_DataRow.CreatedDate
        End Get
    End Property
    Public ReadOnly Property UpdatedBy() As String
        Get
            Return m_DataRow.UpdatedBy
        End Get
    End Property
    Public ReadOnly Property UpdatedDate() As Nullable(Of DateTime)
        Get
            Return m_DataRow.UpdatedDate
        End Get
    End Property
    Public ReadOnly Property PickedBy() As String
        Get
            Return m_DataRow.PickedBy
        End Get
    End Property
    Public ReadOnly Property PickedDate() As Nullable(Of DateTime)
        Get
            Return m_DataRow.PickedDate
        End Get
    End Property
    Public Property PickStartDate() As Nullable(Of DateTime)
        Get
            Return m_DataRow.PickStartDate
        End Get
        Set(ByVal Value As Nullable(Of DateTime))
            m_DataRow.PickStartDate = Value
        End Set
    End Property

    Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
        Get
            Return m_DataRow.DataRow
        End Get
    End Property
    Public Sub Delete() Implements IBusinessLogicObject.Delete
        m_DataRow.MarkAsDeleted()
    End Sub
    Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase
        Get
            Return m_DataRow.InDatabase
        End Get
    End Property

    Private ReadOnly Property IBusinessLogicObject_Log() As Log Implements IBusinessLogicObject.Log
        Get
            Return m_Log
        End Get
    End Property

    Public ReadOnly Property MarkedAsDeleted() As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
        Get
            Return m_DataRow.MarkedAsDeleted
        End Get
    End Property

    Public ReadOnly Property Session As Session Implements IBusinessLogicObject.Session
        Get
            Return Me.m_Session
        End Get
    End Property

    Public Sub SetProperty( _
            ByVal PropertyName As String, _
            ByVal Value As Object, _
            ByVal DateTimeConverter As DataExchange.IConvert) _
            Implements IBusinessLogicObject.SetProperty
        ' The column is found by the property's name, so PropertyName must also be a tbPicklist
        ' column name.
        Common.SetProperty(Me, PropertyName, Value, m_DataRow.DataRow.Table.Columns(PropertyName), DateTimeConverter)
    End Sub

    Private Sub m_PicklistTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_PicklistTable.ColumnChanged
        ' The table may hold other picklists' rows, so only this picklist's changes raise
        ' PropertyChanged, with the column name as the property name.
        If GUIDPicklist = ToStringGuid(e.Row("GUIDPicklist")) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(e.Column.ColumnName))
        End If
    End Sub

    Private Sub m_DetailTable_ColumnChanged(ByVal sender As Object, e As DataColumnChangeEventArgs) Handles m_DetailTable.ColumnChanged
        ' Changes to detail rows that have no PicklistDetail here, such as rows of another
        ' picklist, are ignored.
        Dim GUIDPicklistDetail = e.Row.Value(Of Guid)("GUIDPicklistDetail")
        Dim Detail As PicklistDetail = m_Details.GetByGUIDPicklistDetail(ToStringGuid(GUIDPicklistDetail))
        If Detail IsNot Nothing Then
            Detail.RaisePropertyChangedEvent(New PropertyChangedEventArgs(e.Column.ColumnName))
        End If
    End Sub

    Private Sub m_LotTable_ColumnChanged(sender As Object, e As DataColumnChangeEventArgs) Handles m_LotTable.ColumnChanged
        ' A lot change is raised on the detail that owns the lot, together with the lot's GUID.
        Dim GUIDPicklistDetail = e.Row.Value(Of Guid)("GUIDPicklistDetail")
        Dim Detail As PicklistDetail = m_Details.GetByGUIDPicklistDetail(ToStringGuid(GUIDPicklistDetail))
        If Detail IsNot Nothing Then
            Dim GUIDPicklistDetailLot = e.Row.Value(Of Guid)("GUIDPicklistDetailLot")
            Detail.RaiseLotPropertyChangedEvent(GUIDPicklistDetailLot, _
                        New PropertyChangedEventArgs(e.Column.ColumnName))
        End If
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property Printed() As Boolean
        Get
            Return m_DataRow.Printed
        End Get
        Set(ByVal Value As Boolean)
            m_DataRow.Printed = Value
        End Set
    End Property
    Public Shared Function MarkBeingPicked(ByVal Session As Session, ByVal Picklist As Picklist, ByVal Order As SalesOrder, ByVal PicklistIDs As String, ByVal SetPrinted As Boolean) As DataSet
        ' PicklistIDs goes into the SQL as given, so callers pass a ready, quoted list. It reads
        ' the picklists still ready to pick or on hold, plus their orders at workflow code R or D
        ' that are not yet at PickInProgressGUID. After submitting, the data set is returned for
        ' RevertBeingPicked.
        MarkBeingPicked = Session.Connections.ReturnDataSet( _
            "SELECT GUIDPicklist, PicklistStatus, " & _
                "[Printed], " & _
                "UpdatedBy, UpdatedDate, BeingPickedBy, BeingPickedDate, PickStartDate " & _
            "FROM tbPicklist " & _
            "WHERE PicklistID IN (" & PicklistIDs & ") " & _
              "And PicklistStatus IN (" & ObjectExtensions.DBQuote(Picklist.Status.ReadyToPick, False) & "," & ObjectExtensions.DBQuote(Picklist.Status.OnHold, False) & ")" & _
            " SELECT GUIDOrder, GUIDOrderWorkFlowStatus, UpdatedBy, UpdatedDate " & _
            "FROM tbOrders " & _
            "WHERE GUIDOrder IN " & _
              "(SELECT po.GUIDOrder " & _
              "FROM PicklistOrder po " & _
              "LEFT JOIN tbOrders o ON o.GUIDOrder = po.GUIDOrder " & _
              "LEFT JOIN tbOrderWorkFlowStatus wfs ON wfs.GUIDOrderWorkFlowStatus = o.GUIDOrderWorkFlowStatus " & _
              "WHERE PicklistID IN (" & PicklistIDs & ") AND wfs.WorkFlowStatus IN (" & ObjectExtensions.DBQuote("R", False) & "," & ObjectExtensions.DBQuote("D", False) & ")) " & _
            "AND NOT (GUIDOrderWorkFlowStatus = " & ObjectExtensions.DBQuote(PickInProgressGUID, False) & ")", _
            New String() {"tbPicklist", "tbOrders"}, False)

        For Each Row In MarkBeingPicked.Tables("tbPicklist").Rows
            ' The status and who/when fields are set only when the picklist is not already being
            ' picked. PickStartDate is set only once.
            If CStr2(Row("PicklistStatus")) <> Picklist.Status.BeingPicked Then
                Row("PicklistStatus") = Picklist.Status.BeingPicked
                Row("BeingPickedBy") = Session.User.LogonID
                Row("BeingPickedDate") = Now
            End If
            If SetPrinted AndAlso Not CBoolean(Row("Printed"), False, False) Then
                Row("Printed") = 1
            End If
            If IsDBNull(Row("PickStartDate")) Then
                Row("PickStartDate") = Now
            End If
            Row("UpdatedBy") = Session.User.LogonID
            Row("UpdatedDate") = Now
        Next

        ' Keeps the in-memory Picklist in step with the rows just changed. Moving to Being Picked
        ' does not run Validate, since only "C" does.
        If Picklist IsNot Nothing Then
            If Picklist.PicklistStatus <> Status.BeingPicked Then
                Picklist.PicklistStatus = Status.BeingPicked
            End If
            If SetPrinted AndAlso Not Picklist.Printed Then
                Picklist.Printed = True
            End If
            If Not Picklist.PickStartDate.HasValue Then
                Picklist.PickStartDate = Now
            End If
        End If

        For Each Row In MarkBeingPicked.Tables("tbOrders").Rows
            Row("GUIDOrderWorkFlowStatus") = PickInProgressGUID
            Row("UpdatedBy") = Session.User.LogonID
            Row("UpdatedDate") = Now
        Next
        If Order IsNot Nothing Then
            Order.GUIDOrderWorkFlowStatus = PickInProgressGUID
        End If
        ' Submitted with Revert False, so each row is matched by its GUID alone.
        SubmitBeingPickedDataSet(Session, MarkBeingPicked, False)
        MarkBeingPicked.InvertChanges()

    End Function
    Public Shared Sub RevertBeingPicked(ByVal Session As Session, ByVal Data As DataSet)
        SubmitBeingPickedDataSet(Session, Data, True)
    End Sub
    Protected Shared Sub SubmitBeingPickedDataSet(ByVal Session As Session, ByVal Data As DataSet, ByVal Revert As Boolean)
        ' Nothing to submit for a Nothing data set, so RevertBeingPicked can be handed the result
        ' of a call that never happened.
        If Data Is Nothing Then Return

        Dim Adapter As New SqlClient.SqlDataAdapter
        Dim Command As New SqlClient.SqlCommand
        ' In Revert mode the row must still carry its original UpdatedBy and UpdatedDate. A
        ' picklist changed by someone else in between is then left alone.
        Command.CommandText = _
            "UPDATE tbPicklist " & _
            "SET PicklistStatus = @PicklistStatus, " & _
                 "[Printed] = @Printed, " & _
                 "UpdatedBy = @UpdatedBy, " & _
                 "UpdatedDate = @UpdatedDate, " & _
                 "BeingPickedBy = @BeingPickedBy, " & _
                 "BeingPickedDate = @BeingPickedDate, " & _
                 "PickStartDate = @PickStartDate " & _
            "WHERE GUIDPicklist = @GUIDPicklist" & _
                 If(Revert, _
                 " AND UpdatedBy = @OriginalUpdatedBy " & _
                 "AND UpdatedDate = @OriginalUpdatedDate", _
                 "")
        Command.Parameters.Add("@PicklistStatus", SqlDbType.VarChar).SourceColumn = "PicklistStatus"
        Command.Parameters.Add("@Printed", SqlDbType.Bit).SourceColumn = "Printed"
        Command.Parameters.Add("@UpdatedBy", SqlDbType.VarChar).SourceColumn = "UpdatedBy"
        Command.Parameters.Add("@UpdatedDate", SqlDbType.DateTime).SourceColumn = "UpdatedDate"
        Command.Parameters.Add("@BeingPickedBy", SqlDbType.VarChar).SourceColumn = "BeingPickedBy"
        Command.Parameters.Add("@BeingPickedDate", SqlDbType.DateTime).SourceColumn = "BeingPickedDate"
        Command.Parameters.Add("@PickStartDate", SqlDbType.DateTime).SourceColumn = "PickStartDate"
        Command.Parameters.Add("@GUIDPicklist", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDPicklist"
        ' The key is read from the original row version, so the update finds the row as it was
        ' loaded.
        Command.Parameters("@GUIDPicklist").SourceVersion = DataRowVersion.Original
        Command.Parameters.Add("@OriginalUpdatedBy", SqlDbType.VarChar).SourceColumn = "UpdatedBy"
        Command.Parameters("@OriginalUpdatedBy").SourceVersion = DataRowVersion.Original
        Command.Parameters.Add("@OriginalUpdatedDate", SqlDbType.DateTime).SourceColumn = "UpdatedDate"
        Command.Parameters("@OriginalUpdatedDate").SourceVersion = DataRowVersion.Original
        Command.Connection = Session.Connections.ConnectionADODotNet
        Command.Transaction = Session.Connections.TransactionADODotNet
        ' AcceptChangesDuringUpdate False keeps the rows in Modified state with both versions
        ' after the update, which the steps that follow rely on.
        Adapter.AcceptChangesDuringUpdate = False
        Adapter.UpdateCommand = Command
        Adapter.SafeUpdate(Data.Tables("tbPicklist"))

        Adapter = New SqlClient.SqlDataAdapter
        Command = New SqlClient.SqlCommand
        Command.CommandText = _
            "UPDATE tbOrders " & _
            "SET GUIDOrderWorkFlowStatus = @GUIDOrderWorkFlowStatus, " & _
                 "UpdatedBy = @UpdatedBy, " & _
                 "UpdatedDate = @UpdatedDate " & _
            "WHERE GUIDOrder = @GUIDOrder" & _
                 If(Revert, _
                " AND UpdatedBy = @OriginalUpdatedBy " & _
                 "AND UpdatedDate = @OriginalUpdatedDate", _
                "")
        Command.Parameters.Add("@GUIDOrderWorkFlowStatus", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDOrderWorkFlowStatus"
        Command.Parameters.Add("@UpdatedBy", SqlDbType.VarChar).SourceColumn = "UpdatedBy"
        Command.Parameters.Add("@UpdatedDate", SqlDbType.DateTime).SourceColumn = "UpdatedDate"
        Command.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDOrder"
        Command.Parameters("@GUIDOrder").SourceVersion = DataRowVersion.Original
        Command.Parameters.Add("@OriginalUpdatedBy", SqlDbType.VarChar).SourceColumn = "UpdatedBy"
        Command.Parameters("@OriginalUpdatedBy").SourceVersion = DataRowVersion.Original
        Command.Parameters.Add("@OriginalUpdatedDate", SqlDbType.DateTime).SourceColumn = "UpdatedDate"
        Command.Parameters("@OriginalUpdatedDate").SourceVersion = DataRowVersion.Original
        Command.Connection = Session.Connections.ConnectionADODotNet
        Command.Transaction = Session.Connections.TransactionADODotNet
        Adapter.AcceptChangesDuringUpdate = False
        Adapter.UpdateCommand = Command
        Adapter.SafeUpdate(Data.Tables("tbOrders"))
    End Sub

    Public Shared Sub MarkPackaging(ByVal Session As Session, ByVal PicklistIDs As String)
        ' With no default workflow status configured for a printed pack list, nothing is updated.
        Dim WorkFlowStatus As String = Session.Company.DefaultPackListPrintedWorkflowStatus
        If WorkFlowStatus <> "" Then
            Dim Statement As String = _
                SalesOrder.GetUpdateGUIDOrderWorkFlowStatusSQL(Session, WorkFlowStatus, _
                    "GUIDOrder IN " & _
                    "(SELECT GUIDOrder " & _
                    "FROM PicklistOrder " & _
                    "WHERE PicklistID IN (" & PicklistIDs & "))")
            Session.Connections.ExecuteADODotNetCommand(Statement)
        End If
    End Sub

    Public Shared Function StatusIsInList(ByVal GUIDOrderWorkFlowStatus As String, ByVal StatusList As String) As Boolean
        ' The list is split on commas, each entry is trimmed, and comparison ignores case, so "x,
        ' Y" contains "y". An empty status or list gives False.
        StatusList = Trim(StatusList)
        If GUIDOrderWorkFlowStatus <> "" AndAlso _
                StatusList <> "" Then
            Dim Statuses() As String = Strings.Split(StatusList, ",")
            For Each Status As String In Statuses
                If String.Equals(GUIDOrderWorkFlowStatus, Trim(Status), StringComparison.InvariantCultureIgnoreCase) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' In-memory ledger of what CreatePicklist has already reserved per product and location during
    ''' one run, keyed on both columns through a sorted view.
    ''' </summary>
    Private Class Allocation
        Protected ReservationTable As DataTable
        Protected ReservationView As DataView
        Public Sub New()
            ReservationTable = New DataTable
            ReservationTable.Columns.Add("GUIDProduct", GetType(Guid))
            ReservationTable.Columns.Add("GUIDWHLocation", GetType(Guid))
            ReservationTable.Columns.Add("Qty", GetType(Decimal))
            ReservationView = New DataView(ReservationTable, "", "GUIDProduct, GUIDWHLocation", DataViewRowState.CurrentRows)
        End Sub
        Public Sub Reserve(ByVal GUIDProduct As Guid, _
                           ByVal GUIDWHLocation As Guid?, _
                           ByVal Qty As Decimal)
            ' Negative quantities are ignored. A first reservation adds a row for the product and
            ' location, and later ones add to its Qty.
            If Qty < 0 Then Return
            Dim Row As DataRow = ReservationView.FindRow(GUIDProduct, ToAdoDotNetGuid(GUIDWHLocation))
            If Row Is Nothing Then
                Row = ReservationTable.NewRow
                Row("GUIDProduct") = GUIDProduct
                Row("GUIDWHLocation") = ToAdoDotNetGuid(GUIDWHLocation)
                ReservationTable.Rows.Add(Row)
            End If
            Row("Qty") = CDec2(Row("Qty")) + Qty
        End Sub
        Public Function Reserved(ByVal GUIDProduct As Guid, _
                                 ByVal GUIDWHLocation As Guid?) As Decimal
            Dim Row As DataRow = ReservationView.FindRow(GUIDProduct, ToAdoDotNetGuid(GUIDWHLocation))
            If Row Is Nothing Then
                Return 0D
            Else
                Return CDec2(Row("Qty"))
            End If
        End Function
    End Class
    ''' <summary>
    ''' Groups a line's quantities by warehouse location and keeps insertion order for enumeration.
    ''' A bucket with no location cannot be a dictionary key, so it is held separately in
    ''' m_NullLocation.
    ''' </summary>
    Private Class LocationQtys
        Implements IEnumerable(Of LocationQty)
        Protected m_List As New List(Of LocationQty)
        Protected m_Index As New Dictionary(Of Nullable(Of Guid), LocationQty)
        Protected m_NullLocation As LocationQty
        ''' <summary>
        ''' A second Add for the same location, including the null one, merges into the existing
        ''' bucket instead of creating a new one.
        ''' </summary>
        Public Sub Add(ByVal GUIDWHLocation As Nullable(Of Guid), _
                       ByVal QtyPicked As Nullable(Of Decimal), _
                       ByVal QtyToPick As Nullable(Of Decimal), _
                       ByVal OrderDetailLot As DataRow)
            If Contains(GUIDWHLocation) Then
                Dim LocationQty As LocationQty = Me(GUIDWHLocation)
                LocationQty.Add(QtyPicked, QtyToPick, OrderDetailLot)
            Else
                Dim LocationQty As New LocationQty(GUIDWHLocation, QtyPicked, QtyToPick, OrderDetailLot)
                m_List.Add(LocationQty)
                If GUIDWHLocation.HasValue Then
                    m_Index.Add(GUIDWHLocation, LocationQty)
                Else
                    m_NullLocation = LocationQty
                End If
            End If
        End Sub
        Public Sub Clear()
            m_List.Clear()
            m_Index.Clear()
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return m_List.Count
            End Get
        End Property
        Public ReadOnly Property QtyPicked() As Nullable(Of Decimal)
            Get
                ' Nothing when no bucket has a picked value. Otherwise it is the sum of those that
                ' do, for example 6 and Nothing give 6.
                QtyPicked = Nothing
                For Each LocationQty In m_List
                    If LocationQty.QtyPicked.HasValue Then
                        QtyPicked = (If(QtyPicked.HasValue, QtyPicked.Value, 0D)) + LocationQty.QtyPicked.Value
                    End If
                Next
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As LocationQty
            Get
                Return m_List(Index)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal GUIDWHLocation As Nullable(Of Guid)) As LocationQty
            Get
                Return If(GUIDWHLocation.HasValue, If(m_Index.ContainsKey(GUIDWHLocation), m_Index(GUIDWHLocation), Nothing), m_NullLocation)
            End Get
        End Property
        Public ReadOnly Property Contains(ByVal GUIDWHLocation As Nullable(Of Guid)) As Boolean
            Get
                Return If(GUIDWHLocation.HasValue, m_Index.ContainsKey(GUIDWHLocation), m_NullLocation IsNot Nothing)
            End Get
        End Property
        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of LocationQty) Implements System.Collections.Generic.IEnumerable(Of LocationQty).GetEnumerator
            Return m_List.GetEnumerator
        End Function
        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return m_List.GetEnumerator
        End Function
    End Class
    Private Class LocationQty
        Public GUIDWHLocation As Nullable(Of Guid)
        Public QtyPicked As Nullable(Of Decimal)
        Public QtyToPick As Nullable(Of Decimal)
        Public OrderDetailLots As New List(Of DataRow)
        Public Sub New()
        End Sub
        Public Sub New(ByVal GUIDWHLocation As Nullable(Of Guid), _
                        ByVal QtyPicked As Nullable(Of Decimal), _
                        ByVal QtyToPick As Nullable(Of Decimal), _
                        ByVal OrderDetailLot As DataRow)
            ' When a lot row comes without an explicit picked quantity, the lot's Quantity is used
            ' as QtyPicked.
            If OrderDetailLot IsNot Nothing AndAlso Not QtyPicked.HasValue Then
                Dim OrderDetailLotRow As New Tables.tbOrderDetailLotDataRow(OrderDetailLot)
                If OrderDetailLotRow.Quantity IsNot Nothing Then
                    QtyPicked = (If(QtyPicked.HasValue, QtyPicked.Value, 0D)) + CDec(OrderDetailLotRow.Quantity)
                End If
            End If
            Me.GUIDWHLocation = GUIDWHLocation
            Add(QtyPicked, QtyToPick, OrderDetailLot)
        End Sub
        Public Sub Add(ByVal QtyPicked As Nullable(Of Decimal), _
                       ByVal QtyToPick As Nullable(Of Decimal), _
                       ByVal OrderDetailLot As DataRow)
            ' A missing value adds nothing. The first real value starts from 0, so a bucket's
            ' total stays Nothing until something is added.
            If QtyPicked.HasValue Then Me.QtyPicked = (If(Me.QtyPicked.HasValue, Me.QtyPicked.Value, 0D)) + QtyPicked.Value
            If QtyToPick.HasValue Then Me.QtyToPick = (If(Me.QtyToPick.HasValue, Me.QtyToPick.Value, 0D)) + QtyToPick.Value
            If OrderDetailLot IsNot Nothing Then OrderDetailLots.Add(OrderDetailLot)
        End Sub
    End Class
End Class
End Namespace
