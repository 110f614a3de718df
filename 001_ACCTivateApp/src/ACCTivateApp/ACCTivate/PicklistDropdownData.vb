' Keeps lot/serial lookup tables for one product in one warehouse so that a pick-list detail's lot
' dropdown can be filled. DetailChanged re-queries the tables only when the detail's
' product/warehouse pair differs from the cached pair, or when nothing has been loaded yet. After
' a reload it rebuilds both views and calls RecomputeAvailableAdjustment, which uses
' AdjustAvailability to subtract picked quantities. AdjustAvailability depends on the views that
' DetailChanged builds, so DetailChanged must run first.
Imports ACCTivateApp.ACCTivate.Documents


Namespace ACCTivateApp.ACCTivate
''' <exclude />
Public Class PicklistDropdownData

    ''' <summary>
    ''' Cache keys for DetailChanged. m_GUIDProduct and m_GUIDWarehouse are written back after a rebuild.
    ''' </summary>
    Protected m_Session As Session
    Protected m_GUIDProduct As Guid?
    Protected m_GUIDWarehouse As Guid?

    Public LotSerialTable As DataTable
    Public LotSerialInventoryTable As DataTable
    Public LotSerialInventory As DataView
    Public LotSerialInventoryByGUIDINVLotSerial As DataView

    Public Sub New(ByVal Session As ACCTivateApp.ACCTivate.Session)
        m_Session = Session
    End Sub

    Public Sub DetailChanged(ByVal PicklistDetail As PicklistDetail)
        Dim GUIDWarehouse As Guid? = If(PicklistDetail IsNot Nothing, Common.ToNullableGuid(PicklistDetail.Parent.GUIDWarehouse), Nothing)
        ' The product is taken only for numbered details. Otherwise both queries fall back to "1 =
        ' 0", which gives empty tables that still have their columns.
        Dim GUIDProduct As Guid? = If(PicklistDetail IsNot Nothing AndAlso PicklistDetail.IsNumbered, Common.ToNullableGuid(PicklistDetail.GUIDProduct), Nothing)
        ' Nullable.Equals treats two Nothing values as equal. Moving between un-numbered details
        ' in the same warehouse therefore keeps the existing empty tables.
        If Not (Nullable.Equals(GUIDProduct, m_GUIDProduct) AndAlso Nullable.Equals(GUIDWarehouse, m_GUIDWarehouse)) OrElse LotSerialTable Is Nothing Then
            LotSerialTable = m_Session.Connections.ReturnDataTable("SELECT * FROM tbINVLotSerial WHERE " & If(GUIDProduct.HasValue, "GUIDProduct = '" & Common.ToStringGuid(GUIDProduct) & "'", "1 = 0"), "tbINVLotSerial", False)
            LotSerialInventoryTable = m_Session.Connections.ReturnDataTable("SELECT *, Location AS Description, LotNumber AS Number FROM LotSerialInventory WHERE " & If(GUIDProduct.HasValue, "GUIDProduct = '" & Common.ToStringGuid(GUIDProduct) &
                                                        "' AND GUIDWarehouse = '" & Common.ToStringGuid(GUIDWarehouse) & "'", "1 = 0"), "LotSerialInventory", False)
            LotSerialInventoryTable.Columns.Add("AvailableAdjustment", GetType(Decimal))
            ' This is an expression column, so it recomputes whenever AvailableAdjustment changes.
            ' For example, Available 5 and adjustment -2 give 3. A null in either column counts as
            ' 0.
            LotSerialInventoryTable.Columns.Add("AdjustedAvailable", GetType(Decimal), "ISNULL(Available, 0) + ISNULL(AvailableAdjustment, 0)")
            ' Only rows whose adjusted quantity is above zero stay visible, sorted by lot number.
            ' A lot whose adjustment brings it to 0 drops out of this view.
            LotSerialInventory = New DataView(LotSerialInventoryTable, "AdjustedAvailable > 0", "LotNumber", DataViewRowState.CurrentRows)
            ' This view is unfiltered and sorted on GUIDINVLotSerial because FindDataRows in
            ' AdjustAvailability searches on the sort key.
            LotSerialInventoryByGUIDINVLotSerial = New DataView(LotSerialInventoryTable, "", "GUIDINVLotSerial", DataViewRowState.CurrentRows)

            RecomputeAvailableAdjustment(PicklistDetail)

            ' The cache keys are stored only after the tables, views and adjustments are rebuilt.
            m_GUIDProduct = GUIDProduct
            m_GUIDWarehouse = GUIDWarehouse
        End If
    End Sub

    Protected Sub RecomputeAvailableAdjustment(ByVal PicklistDetail As PicklistDetail)
        ' With no product, the adjustments stay null, and AdjustedAvailable then equals Available.
        If PicklistDetail Is Nothing OrElse PicklistDetail.GUIDProduct = "" Then Return

        ' Adjustments are zeroed first so the recompute starts from scratch instead of adding to
        ' earlier totals.
        For Each dr As DataRow In LotSerialInventoryTable.Rows
            dr("AvailableAdjustment") = 0D
        Next

        For Each pd As PicklistDetail In PicklistDetail.Parent.Details
            If pd.GUIDProduct = PicklistDetail.GUIDProduct Then
                For Each pdl As PicklistDetailLot In pd.Lots
                    ' The quantity is negated, so a line with a picked adjustment of 3 moves that
                    ' lot's AvailableAdjustment to -3. Every detail for the same product counts,
                    ' including the one passed in.
                    AdjustAvailability(Common.ToNullableGuid(pdl.GUIDINVLotSerial), -Common.CDec2(pdl.QtyPickedAdjustment))
                Next
            End If
        Next
    End Sub

    Public Sub AdjustAvailability(ByVal GUIDINVLotSerial As Guid?, ByVal Qty As Decimal)
        If Not GUIDINVLotSerial.HasValue Then Return

        ' Only the first matching row is changed. An unknown lot GUID is ignored.
        Dim lotSerialInventoryRows As DataRow() = LotSerialInventoryByGUIDINVLotSerial.FindDataRows(GUIDINVLotSerial)
        If lotSerialInventoryRows.Length > 0 Then
            lotSerialInventoryRows(0)("AvailableAdjustment") = Common.CDec2(lotSerialInventoryRows(0)("AvailableAdjustment")) + Qty
        End If
    End Sub

End Class
End Namespace
