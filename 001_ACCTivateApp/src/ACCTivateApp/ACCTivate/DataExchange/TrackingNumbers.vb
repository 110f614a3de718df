' Loads shipped but not yet synced shipment data for one shopping cart template from SQL Server
' into four related DataTables, builds a per-order summary of tracking numbers, and offers lookups
' between shipments, packages and items. The constructor does all of the loading in one batched
' query, stamps each selected shipment record's WebSyncDate and saves it at once, then builds the
' sorted DataViews that every Find method depends on. Rows are not removed to exclude them; a
' Hidden column, filtered out by each table's DefaultView, marks the shipments, packages, items
' and orders to skip. HideShipmentsWithEmptyPackages sets those flags in a fixed order, and
' UpdateWebPackageIDs writes package IDs back inside the session's transaction.
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.DataExchange
    Public Class TrackingNumbers
        ''' <summary>
        ''' Kept for UpdateWebPackageIDs, which needs the session's ADO.NET connection and
        ''' transaction.
        ''' </summary>
        Private m_Session As ACCTivateApp.ACCTivate.Session

        ''' <summary>
        ''' Built in memory by CombineTrackingNumbersByOrder with one row per WebOrderNumber; it is
        ''' not one of the query's result sets.
        ''' </summary>
        Private m_Orders As DataTable
        ''' <summary>
        ''' Raw tbShipment rows (SELECT *) for the selected shipments; the constructor saves them
        ''' with a new WebSyncDate and ClearShipmentWebSyncDate edits them again.
        ''' </summary>
        Private m_ShipmentRecords As DataTable
        ''' <summary>
        ''' One row per shipment-order pair, so a shipment linked to several orders appears once for
        ''' each order.
        ''' </summary>
        Private m_Shipments As DataTable
        ''' <summary>
        ''' Only non-voided packages whose CarrierPackageID (exposed as TrackingNumber) is not
        ''' empty.
        ''' </summary>
        Private m_Packages As DataTable
        ''' <summary>
        ''' Packed items from tbShipmentItem plus order lines not yet packed, combined by UNION ALL.
        ''' </summary>
        Private m_Items As DataTable

        ''' <summary>
        ''' These lookup views are sorted on one key so they can be searched by that key; they have
        ''' no row filter, so rows flagged Hidden are still found through them.
        ''' </summary>
        Private m_ShipmentRecordsByGUIDShipment As DataView
        Private m_ShipmentsByGUIDShipment As DataView
        Private m_PackagesByGUIDOrder As DataView
        Private m_PackagesByGUIDShipment As DataView
        Private m_PackagesByGUIDShipmentPack As DataView
        Private m_ItemsByGUIDShipmentPack As DataView

        'true if we've added a 'Hidden' column to the shipment table
        Private m_HideShipmentsWithEmptyPackages As Boolean

        Public Sub New(ByVal Session As ACCTivate.Session, ByVal Template As ShoppingCartTemplate)
            m_Session = Session

            'get the shipments and packages which will actually make it into the data file
            Dim ItemSource As String = Template.GetOption("Shipment", "DefaultItemSource")
            ' When set, the SKU column uses the product's AlternateProductID instead of the order
            ' line's ProductID or its substitute product's ProductID.
            Dim ExportByAlternateProductID As Boolean = CBoolean(Template.GetOption("Inventory", "ExportByAlternateProductID"), False, False)
            ' ItemSource "1" takes invoiced quantities, "3" takes scheduled quantities, and any
            ' other accepted value ("2") takes ordered quantities; a missing or unrecognised
            ' option falls back to "1".
            If Not Common.IsIn(ItemSource, "1", "2", "3") Then ItemSource = "1"

            'set up names for the columns that will contain the item description and the quantity to export
            Dim GetInvoiced As Boolean = (ItemSource = "1")
            ' For unpacked lines the quantity is the invoiced or ordered amount minus QtyShipped
            ' already recorded in non-voided packs of any shipment on the same invoice; for
            ' example 10 invoiced with 4 already shipped gives 6, and lines that come out at 0 or
            ' less are dropped by the outer Quantity > 0 filter. The scheduled source uses
            ' QtyScheduled with no subtraction. These lines attach to packages that have a
            ' tracking number but no tbShipmentItem rows, so a shipment with two such packages
            ' reports each line twice.
            Dim GetScheduled As Boolean = (ItemSource = "3")

            'select just the items that have not yet been packed
            Dim strSelect1 As String = _
                "SELECT ord.GUIDOrder, ord.WebOrderNumber, ord.WebOrderID, ship.ShipmentNumber, pack.GUIDShipmentPack, orddetail.GUIDOrderDetail, orddetail.LineNumber, orddetail.WebOrderLineID, orddetail.ProductID, orddetail.Description, " & _
                    "COALESCE(" & If(GetInvoiced, "invdetail.QtyInvoiced", If(GetScheduled, "orddetail.QtyScheduled", "orddetail.QtyOrdered")) & ", 0)" & If(GetScheduled, "", " - " & _
                    "(SELECT COALESCE(SUM(QtyShipped), 0) AS QtyShipped FROM tbShipmentItem item WHERE item.GUIDOrderDetail = orddetail.GUIDOrderDetail AND item.GUIDShipmentPack IN (SELECT GUIDShipmentPack FROM tbShipmentPack pack WHERE Voided = 0 AND GUIDShipment IN (SELECT GUIDShipment FROM tbShipment ship2 WHERE ship2.GUIDInvoice = ship.GUIDInvoice)))") & " AS Quantity, " & _
                    "ord.Completed, " & _
                    "NULL AS GUIDShipmentItem, " & If(GetInvoiced, "invdetail.GUIDInvoiceDetail, ", "NULL AS GUIDInvoiceDetail, ") & If(
                    ExportByAlternateProductID, "p.AlternateProductID", "CASE WHEN orddetail.GUIDSubstituteForProduct IS NULL THEN orddetail.ProductID ELSE p.ProductID END") & " AS SKU " & _
                "FROM Orders ord " & _
                "INNER JOIN tbShipmentOrder shipord ON shipord.GUIDOrder = ord.GUIDOrder " & _
                "INNER JOIN tbShipment ship ON ship.GUIDShipment = shipord.GUIDShipment " & _
                "INNER JOIN tbShipmentPack pack ON pack.GUIDShipment = shipord.GUIDShipment AND pack.Voided = 0" & If(
                    GetInvoiced, _
                    " INNER JOIN tbInvoiceDetail invdetail ON invdetail.GUIDInvoice = ship.GUIDInvoice", _
                    "") & If(
                    GetInvoiced, _
                    " INNER JOIN tbOrderDetail orddetail ON orddetail.GUIDOrderDetail = invdetail.GUIDOrderDetail", _
                    " INNER JOIN tbOrderDetail orddetail ON orddetail.GUIDOrder = ord.GUIDOrder") & " LEFT OUTER JOIN Product p " & _
                    "ON p.GUIDProduct = COALESCE(orddetail.GUIDSubstituteForProduct, orddetail.GUIDProduct) " & _
                "WHERE ord.GUIDTemplate = @GUIDTemplate AND " & _
                    "ship.ShipmentStatus = 'S' AND " & _
                    "(ord.UpdatedDate >= @UpdatedDate OR ord.UpdatedDate IS NULL OR ship.UpdatedDate >= @UpdatedDate OR ship.UpdatedDate IS NULL OR @UpdatedDate IS NULL) AND " & _
                    "pack.CarrierPackageID <> '' AND " & _
                    "WebOrderNumber <> '' AND " & _
                    "(SELECT COUNT(*) FROM tbShipmentItem item WHERE item.GUIDShipmentPack = pack.GUIDShipmentPack) = 0 AND NOT ord.OrderStatus IN ('X')"

            'get the combined data
            Dim strSelect As String = _
                " DECLARE @Shipments TABLE(GUIDShipment UNIQUEIDENTIFIER) " & _
                "INSERT INTO @Shipments(GUIDShipment) SELECT ship.GUIDShipment FROM tbShipment ship INNER JOIN tbShipmentOrder shipord ON shipord.GUIDShipment = ship.GUIDShipment INNER JOIN tbOrders ord ON ord.GUIDOrder = shipord.GUIDOrder " & _
                "WHERE ord.GUIDTemplate = @GUIDTemplate AND ship.ShipmentStatus = 'S' AND " & _
                    "(ord.UpdatedDate >= @UpdatedDate OR ord.UpdatedDate IS NULL OR ship.UpdatedDate >= @UpdatedDate OR ship.UpdatedDate IS NULL OR @UpdatedDate IS NULL) AND " & _
                    "(ship.WebSyncDate IS NULL OR ship.UpdatedDate > ship.WebSyncDate) AND " & _
                    "WebOrderNumber <> '' AND NOT ord.OrderStatus IN ('X') " & _
                " SELECT * FROM tbShipment WHERE GUIDShipment IN (SELECT GUIDShipment FROM @Shipments) " & _
                " SELECT ord.GUIDOrder, shipord.GUIDShipmentOrder, shipord.GUIDShipment, ord.OrderNumber, ord.WebOrderNumber, ord.WebOrderID, NULL AS WebOrderPK, ship.WebShipmentID, ship.ShipmentNumber, COALESCE(NULLIF(ship.Carrier, ''), ord.Carrier, '') AS Carrier, " & _
                    "COALESCE(NULLIF(ship.CarrierService, ''), ord.CarrierService, '') AS CarrierService, carrier.Description AS CarrierDescription, ship.ShipmentDate, ord.Completed, ord.LocationID, ord.Reference, ord.Reference2 " & _
                "FROM Orders ord INNER JOIN tbShipmentOrder shipord ON shipord.GUIDOrder = ord.GUIDOrder " & _
                    "INNER JOIN tbShipment ship ON ship.GUIDShipment = shipord.GUIDShipment " & _
                    "LEFT OUTER JOIN tbCarrier carrier ON carrier.Carrier = COALESCE(NULLIF(ship.Carrier, ''), ord.Carrier, '') " & _
                "WHERE ship.GUIDShipment IN (SELECT GUIDShipment FROM @Shipments) " & _
                "ORDER BY ord.WebOrderNumber, ship.ShipmentNumber " & _
                "SELECT ord.GUIDOrder, shipord.GUIDShipmentOrder, shipord.GUIDShipment, pack.GUIDShipmentPack, ord.OrderNumber, ord.WebOrderNumber, ord.WebOrderID, NULL AS WebOrderPK, ship.WebShipmentID, ship.ShipmentNumber, COALESCE(NULLIF(ship.Carrier, ''), ord.Carrier, '') AS Carrier, " & _
                    "COALESCE(NULLIF(ship.CarrierService, ''), ord.CarrierService, '') AS CarrierService, carrier.Description AS CarrierDescription, pack.PackageID, pack.CarrierPackageID AS TrackingNumber, COALESCE(pack.ShipmentDate, ship.ShipmentDate) AS ShipmentDate, " & _
                    "pack.WebPackageID, ord.Completed, pack.Comment, pack.Weight, COALESCE(pack.ShippingCharge, 0) + COALESCE(pack.HandlingCharge, 0) AS ShippingAndHandling " & _
                "FROM Orders ord INNER JOIN tbShipmentOrder shipord ON shipord.GUIDOrder = ord.GUIDOrder " & _
                    "INNER JOIN tbShipment ship ON ship.GUIDShipment = shipord.GUIDShipment " & _
                    "INNER JOIN tbShipmentPack pack ON pack.GUIDShipment = shipord.GUIDShipment AND pack.Voided = 0 " & _
                    "LEFT OUTER JOIN tbCarrier carrier ON carrier.Carrier = COALESCE(NULLIF(ship.Carrier, ''), ord.Carrier, '') " & _
                "WHERE ship.GUIDShipment IN (SELECT GUIDShipment FROM @Shipments) AND pack.CarrierPackageID <> '' " & _
                "ORDER BY ord.WebOrderNumber, ship.ShipmentNumber " & _
                "SELECT GUIDOrder, WebOrderNumber, WebOrderID, GUIDShipmentPack, GUIDOrderDetail, LineNumber, WebOrderLineID, ProductID, Description, Quantity, Completed, GUIDShipmentItem, GUIDInvoiceDetail, SKU " & _
                "FROM (" & _
                    "SELECT ord.GUIDOrder, ord.WebOrderNumber, ord.WebOrderID, ship.ShipmentNumber, pack.GUIDShipmentPack, detail.GUIDOrderDetail, detail.LineNumber, detail.WebOrderLineID, detail.ProductID, detail.Description, " & _
                        "item.QtyShipped AS Quantity, " & _
                        "ord.Completed, " & _
                        "item.GUIDShipmentItem, " & _
                        "NULL AS GUIDInvoiceDetail, " & If(
                        ExportByAlternateProductID, "p.AlternateProductID", "CASE WHEN detail.GUIDSubstituteForProduct IS NULL THEN detail.ProductID ELSE p.ProductID END") & " AS SKU " & _
                    " FROM Orders ord " & _
                        " INNER JOIN tbShipmentOrder shipord ON shipord.GUIDOrder = ord.GUIDOrder " & _
                        " INNER JOIN tbShipment ship ON ship.GUIDShipment = shipord.GUIDShipment " & _
                        " INNER JOIN tbShipmentPack pack ON pack.GUIDShipment = shipord.GUIDShipment AND pack.Voided = 0 " & _
                        " INNER JOIN tbShipmentItem item ON item.GUIDShipmentPack = pack.GUIDShipmentPack " & _
                        " INNER JOIN tbOrderDetail detail ON detail.GUIDOrderDetail = item.GUIDOrderDetail " & _
                        " LEFT OUTER JOIN Product p ON p.GUIDProduct = COALESCE(detail.GUIDSubstituteForProduct, detail.GUIDProduct) " & _
                    " WHERE ship.GUIDShipment IN (SELECT GUIDShipment FROM @Shipments) AND pack.CarrierPackageID <> '' " & _
                    " UNION ALL " & _
                    " SELECT * " & _
                    " FROM (" & strSelect1 & ") ItemsNotPacked " & _
                    " WHERE Quantity > 0 " & _
                ") Items " & _
                "ORDER BY WebOrderNumber, ShipmentNumber, LineNumber"

            ' The batch fills a table variable with GUIDs of shipments for this template that have
            ' status 'S', a non-empty web order number, an order status other than 'X', an update
            ' since the last sync date, and either no WebSyncDate or an UpdatedDate later than it.
            ' It then returns four result sets in this order: raw shipments, shipment-order rows,
            ' packages with a tracking number, and items. Only the unpacked-lines subquery applies
            ' its own filters instead of the table variable, and it does not test WebSyncDate.
            Dim SelectCommand As New SqlClient.SqlCommand
            SelectCommand.CommandText = strSelect
            SelectCommand.CommandType = CommandType.Text
            SelectCommand.Parameters.Add("GUIDTemplate", SqlDbType.UniqueIdentifier).Value = StringToDBGUID(Template.GUIDTemplate)
            ' The query's "OR @UpdatedDate IS NULL" lets a null value pass every row, and an order
            ' or shipment with a null UpdatedDate passes whatever the value.
            SelectCommand.Parameters.Add("UpdatedDate", SqlDbType.DateTime).Value = Template.GetLastSyncDate()

            'run the command
            Dim dsData As DataSet = Session.Connections.ReturnDataSet(SelectCommand, {"ShipmentRecords", "Shipments", "Packages", "Items"}, False)
            ' The table names were given in the same order as the SELECT statements, so reordering
            ' either side would put data under the wrong name.
            m_ShipmentRecords = dsData.Tables("ShipmentRecords")
            m_Shipments = dsData.Tables("Shipments")
            m_Packages = dsData.Tables("Packages")
            m_Items = dsData.Tables("Items")

            ' Built from the packages before any Hidden column exists, so the orders summary gets
            ' its own Hidden column separately below.
            m_Orders = CombineTrackingNumbersByOrder(Packages)

            ' DefaultValue is assigned only after the column has been added, so rows already
            ' loaded hold null in Hidden; the filter therefore treats null as visible. Only
            ' DefaultView applies this filter, while Rows and the lookup views still include
            ' hidden rows.
            m_Shipments.Columns.Add("Hidden", GetType(Boolean)).DefaultValue = False
            m_Shipments.DefaultView.RowFilter = "Hidden = 0 OR Hidden IS NULL"

            m_Packages.Columns.Add("Hidden", GetType(Boolean)).DefaultValue = False
            m_Packages.DefaultView.RowFilter = "Hidden = 0 OR Hidden IS NULL"

            m_Items.Columns.Add("Hidden", GetType(Boolean)).DefaultValue = False
            m_Items.DefaultView.RowFilter = "Hidden = 0 OR Hidden IS NULL"

            m_Orders.Columns.Add("Hidden", GetType(Boolean)).DefaultValue = False
            m_Orders.DefaultView.RowFilter = "Hidden = 0 OR Hidden IS NULL"

            'update the shipment web sync date for those records that will make it into the file
            Dim cmds As New ArrayList
            ' Every selected shipment record gets WebSyncDate = Now and is saved before any export
            ' happens; together with the query's "UpdatedDate > WebSyncDate" test, these shipments
            ' are left out of the next run unless they are updated again.
            For Each drShipment As DataRow In m_ShipmentRecords.Rows
                drShipment("WebSyncDate") = Now
                Dim tbRow As New tbShipmentDataRow(drShipment)
                ' Collects the update statements for each shipment record so that all of them run
                ' together in one call below.
                tbRow.GenerateUpdateStatements(cmds, True)
            Next

            'save changes to shipment records.
            Session.Connections.ExecuteADODotNetCommands(cmds, True)

            ' Built after the Hidden columns and the save; each view's sort key is the only key
            ' the matching Find method can search by.
            m_ShipmentRecordsByGUIDShipment = New DataView(m_ShipmentRecords, "", "GUIDShipment", DataViewRowState.CurrentRows)
            m_ShipmentsByGUIDShipment = New DataView(m_Shipments, "", "GUIDShipment", DataViewRowState.CurrentRows)
            m_PackagesByGUIDOrder = New DataView(m_Packages, "", "GUIDOrder", DataViewRowState.CurrentRows)
            m_PackagesByGUIDShipment = New DataView(m_Packages, "", "GUIDShipment", DataViewRowState.CurrentRows)
            m_PackagesByGUIDShipmentPack = New DataView(m_Packages, "", "GUIDShipmentPack", DataViewRowState.CurrentRows)
            m_ItemsByGUIDShipmentPack = New DataView(m_Items, "", "GUIDShipmentPack", DataViewRowState.CurrentRows)
        End Sub

        ''' <summary>
        ''' The property getters return the live tables; callers that read DefaultView see hidden
        ''' rows filtered out, while Rows includes them.
        ''' </summary>
        Public ReadOnly Property Orders() As DataTable
            Get
                Return m_Orders
            End Get
        End Property
        Public ReadOnly Property Shipments() As DataTable
            Get
                Return m_Shipments
            End Get
        End Property
        Public ReadOnly Property Packages() As DataTable
            Get
                Return m_Packages
            End Get
        End Property
        Public ReadOnly Property Items() As DataTable
            Get
                Return m_Items
            End Get
        End Property

        ''' <summary>
        ''' Walks the packages sorted by WebOrderNumber and then ShipmentDate, merging every package
        ''' of one web order into a single row. For example, packages "T1" and "T2" for the same
        ''' order give "T1 T2", the earliest non-null ShipmentDate, and Completed = False if either
        ''' package is not completed. The constructor calls it without a length, so the -1 default
        ''' means no truncation.
        ''' </summary>
        Private Shared Function CombineTrackingNumbersByOrder(ByVal TrackingNumbers As DataTable, Optional ByVal MaxTrackingNumberLength As Integer = -1) As DataTable
            Dim dvTrackingNumbersByOrder As New DataView(TrackingNumbers, "", "WebOrderNumber, ShipmentDate", DataViewRowState.CurrentRows)
            Dim tblOrders As New DataTable
            tblOrders.Columns.Add("GUIDOrder", GetType(System.Guid))
            tblOrders.Columns.Add("WebOrderNumber", GetType(String))
            tblOrders.Columns.Add("WebOrderID", GetType(String))
            tblOrders.Columns.Add("ShipmentDate", GetType(Date))
            tblOrders.Columns.Add("Carrier", GetType(String))
            tblOrders.Columns.Add("CarrierService", GetType(String))
            tblOrders.Columns.Add("TrackingNumber", GetType(String))
            tblOrders.Columns.Add("Completed", GetType(Boolean))

            Dim dvOrders As New DataView(tblOrders, "", "WebOrderNumber", DataViewRowState.CurrentRows)
            For Each drPack As DataRowView In dvTrackingNumbersByOrder
                ' Rows added to tblOrders show up in this view right away, so later packages for
                ' the same web order find the row created by the first one.
                Dim dv As DataRowView() = dvOrders.FindRows(drPack.Row("WebOrderNumber"))
                Dim drOrder As DataRow
                If dv IsNot Nothing AndAlso UBound(dv) >= 0 Then
                    'found the order.  Combine the information into one record per order
                    drOrder = dv(0).Row

                    'set the date to the earliest date for the shipments
                    If Not IsDBNull(drPack("ShipmentDate")) Then
                        ' Null dates sort first, so the first package may carry no date; this
                        ' keeps the earliest real date from any later package.
                        If IsDBNull(drOrder("ShipmentDate")) OrElse drPack("ShipmentDate") < drOrder("ShipmentDate") Then drOrder("ShipmentDate") = drPack("ShipmentDate")
                    End If

                    'combine the tracking #'s as long as they will fit into the field
                    If MaxTrackingNumberLength > 0 Then
                        ' With a length of 5, "T1" followed by package "T234" becomes "T1 T2"
                        ' because the joined text is cut to the limit.
                        drOrder("TrackingNumber") = Left(CStr(drOrder("TrackingNumber") & " " & drPack.Row("TrackingNumber")), MaxTrackingNumberLength)
                    Else
                        drOrder("TrackingNumber") = drOrder("TrackingNumber") & " " & drPack.Row("TrackingNumber")
                    End If

                    'this order is marked as not completed as long as any of its shipments are not completed
                    If Not drPack("Completed") Then drOrder("Completed") = False
                Else
                    'didn't find the order already in the table (yet).  Create a row for it by using the first package for it.
                    drOrder = tblOrders.NewRow
                    ' A new order row copies Carrier and CarrierService only from its first
                    ' package; later packages never change them.
                    drOrder("GUIDOrder") = drPack.Row("GUIDOrder")
                    drOrder("WebOrderNumber") = drPack.Row("WebOrderNumber")
                    drOrder("WebOrderID") = drPack.Row("WebOrderID")
                    drOrder("ShipmentDate") = drPack.Row("ShipmentDate")
                    drOrder("Carrier") = drPack.Row("Carrier")
                    drOrder("CarrierService") = drPack.Row("CarrierService")
                    If MaxTrackingNumberLength > 0 Then
                        drOrder("TrackingNumber") = Left(CStr(drPack.Row("TrackingNumber")), MaxTrackingNumberLength)
                    Else
                        drOrder("TrackingNumber") = drPack.Row("TrackingNumber")
                    End If

                    ' Seeds Completed from the first package; later packages can only turn it to
                    ' False, never back to True.
                    drOrder("Completed") = drPack.Row("Completed")
                    tblOrders.Rows.Add(drOrder)
                End If
            Next
            ' Leaves every summary row Unchanged so that later Hidden edits are the only pending
            ' changes.
            tblOrders.AcceptChanges()
            Return tblOrders
        End Function

        ''' <summary>
        ''' Returns every package row whose GUIDShipment matches; the DataRow and DataRowView
        ''' overloads read that column from the given row and pass it here without checking for
        ''' null.
        ''' </summary>
        Public Function FindPackagesByShipment(ByVal GUIDShipment As Guid) As DataRowView()
            Return m_PackagesByGUIDShipment.FindRows(GUIDShipment)
        End Function

        Public Function FindPackagesByShipment(ByVal Shipment As DataRow) As DataRowView()
            Return FindPackagesByShipment(Shipment("GUIDShipment"))
        End Function

        Public Function FindPackagesByShipment(ByVal Shipment As DataRowView) As DataRowView()
            Return FindPackagesByShipment(Shipment("GUIDShipment"))
        End Function

        Public Function FindItemsByPackage(ByVal GUIDShipmentPack As Guid) As DataRowView()
            Return m_ItemsByGUIDShipmentPack.FindRows(GUIDShipmentPack)
        End Function

        Public Function FindItemsByPackage(ByVal Package As DataRow) As DataRowView()
            Return FindItemsByPackage(Package("GUIDShipmentPack"))
        End Function

        ''' <summary>
        ''' Searches the view sorted on GUIDShipment; because Shipments has one row per
        ''' shipment-order pair, several rows can share the key being searched.
        ''' </summary>
        Public Function FindShipmentByGUIDShipment(ByVal GUIDShipment As Guid) As DataRow
            Return m_ShipmentsByGUIDShipment.FindRow(GUIDShipment)
        End Function

        Public Function FindShipmentByPackage(ByVal Package As DataRow) As DataRow
            ' A null package gives Nothing; otherwise its GUIDShipment must hold a Guid for the
            ' CType to succeed.
            If Package IsNot Nothing Then Return FindShipmentByGUIDShipment(CType(Package("GUIDShipment"), Guid)) Else Return Nothing
        End Function

        Public Function FindPackageByGUIDShipmentPack(ByVal GUIDShipmentPack As Guid) As DataRow
            Return m_PackagesByGUIDShipmentPack.FindRow(GUIDShipmentPack)
        End Function

        Public Function FindPackageByItem(ByVal ItemRow As DataRow) As DataRow
            If ItemRow IsNot Nothing Then Return FindPackageByGUIDShipmentPack(CType(ItemRow("GUIDShipmentPack"), Guid)) Else Return Nothing
        End Function
        ''' <summary>
        ''' The implicit return variable starts at 0 and counts the package's items whose
        ''' WebOrderLineID, after CStr2, is not empty; hidden items are counted, and a package with
        ''' no items gives 0.
        ''' </summary>
        Public Function WebOrderLineCount(ByVal Package As DataRow) As Integer
            Dim Items As DataRowView() = FindItemsByPackage(Package)
            If Items IsNot Nothing Then
                For Each Item As DataRowView In Items
                    If CStr2(Item("WebOrderLineID")) <> "" Then
                        WebOrderLineCount += 1
                    End If
                Next
            End If
        End Function

        Public Function FindItemsByPackage(ByVal Package As DataRowView) As DataRowView()
            Return FindItemsByPackage(Package("GUIDShipmentPack"))
        End Function

        ''' <summary>
        ''' Writes changed WebPackageID values back to tbShipmentPack through a data adapter that
        ''' only has an update command.
        ''' </summary>
        Public Sub UpdateWebPackageIDs()
            Dim adapter As New SqlClient.SqlDataAdapter
            'Create update command
            Dim sqlUPDATE As New SqlClient.SqlCommand
            sqlUPDATE.CommandText = "UPDATE tbShipmentPack SET WebPackageID = @WebPackageID WHERE GUIDShipmentPack = @GUIDShipmentPack"

            sqlUPDATE.Parameters.Add(New SqlClient.SqlParameter("@WebPackageID", SqlDbType.VarChar))
            sqlUPDATE.Parameters("@WebPackageID").SourceVersion = DataRowVersion.Current
            sqlUPDATE.Parameters("@WebPackageID").SourceColumn = "WebPackageID"

            sqlUPDATE.Parameters.Add(New SqlClient.SqlParameter("@GUIDShipmentPack", SqlDbType.UniqueIdentifier))
            ' The key is read from the Original version so that the WHERE clause matches the row
            ' as it was loaded.
            sqlUPDATE.Parameters("@GUIDShipmentPack").SourceVersion = DataRowVersion.Original
            sqlUPDATE.Parameters("@GUIDShipmentPack").SourceColumn = "GUIDShipmentPack"

            sqlUPDATE.CommandType = CommandType.Text
            ' Runs on the session's open connection and transaction, so these updates commit or
            ' roll back with the rest of that transaction.
            sqlUPDATE.Connection = m_Session.Connections.ConnectionADODotNet
            sqlUPDATE.Transaction = m_Session.Connections.TransactionADODotNet

            'Attach command
            adapter.UpdateCommand = sqlUPDATE
            ' Only rows whose state is Modified run UpdateCommand; setting Hidden also marks a
            ' package Modified, so hidden packages are written too, with their current
            ' WebPackageID.
            adapter.Update(Packages)
        End Sub

        ''' <summary>
        ''' Searches the unfiltered items view, so an item flagged Hidden still counts as the
        ''' package having items.
        ''' </summary>
        Protected Function PackageHasNoItems(ByVal PackageRow As DataRow) As Boolean
            Dim ItemsByPackage As DataRowView() = FindItemsByPackage(PackageRow)
            Return ItemsByPackage Is Nothing OrElse ItemsByPackage.Length = 0
        End Function

        ''' <summary>
        ''' Only packages in the Packages table (non-voided, with a tracking number) are checked; a
        ''' null row gives False.
        ''' </summary>
        Protected Function ShipmentContainsPackageWithoutItems(ByVal ShipmentRow As DataRow) As Boolean
            If ShipmentRow Is Nothing Then Return False

            Dim PackagesByShipment As DataRowView() = FindPackagesByShipment(ShipmentRow)
            For Each PackageRow As DataRowView In PackagesByShipment
                If PackageHasNoItems(PackageRow.Row) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Clears WebSyncDate on the matching raw shipment record in memory; this class does not
        ''' save ShipmentRecords again after the constructor's save.
        ''' </summary>
        Public Sub ClearShipmentWebSyncDate(ByVal ShipmentRow As DataRow)
            If ShipmentRow Is Nothing Then Exit Sub
            Dim ShipmentRecord As DataRow = m_ShipmentRecordsByGUIDShipment.FindRow(ShipmentRow("GUIDShipment"))
            If ShipmentRecord IsNot Nothing Then ShipmentRecord("WebSyncDate") = DBNull.Value
        End Sub

        'hide shipments(and all packages and items from those shipments) that only contain items which
        'have already been exported
        Public Sub HideShipmentsWithEmptyPackages(ByVal State As ConnectorState)
            ' This guard makes the hiding run once per instance; the flag is set at the end, and
            ' the ExportEmptyPackages exit below leaves it unset, so that check happens again on
            ' each call.
            If m_HideShipmentsWithEmptyPackages Then Exit Sub

            If CBoolean(State.Template.GetOption("Shipment", "ExportEmptyPackages"), False, False) Then Exit Sub

            'hide shipments containing packages without items, also hide the shipmentrecord so it won't
            'be re-sent when the user attempts to re-send this file
            Dim HideCount As Integer
            ' Shipments must be flagged first because the package loop reads their Hidden value,
            ' and the item loop then reads the packages' values.
            For Each Ship In m_Shipments.Rows
                If ShipmentContainsPackageWithoutItems(CType(Ship, DataRow)) Then
                    ClearShipmentWebSyncDate(CType(Ship, DataRow))
                    Ship("Hidden") = True
                    HideCount += 1
                End If
            Next

            'hide packages not having items
            For Each package In m_Packages.Rows
                ' A package is hidden only when its shipment is hidden; FalseIfNull is needed
                ' because Hidden is null on rows loaded before the column was added.
                Dim Shipment As DataRow = FindShipmentByPackage(CType(package, DataRow))
                If Shipment IsNot Nothing AndAlso FalseIfNull(Shipment("Hidden")) Then package("Hidden") = True
            Next

            'hide items not having orders
            For Each Item As DataRow In m_Items.Rows
                ' Items follow their package, so a whole hidden shipment drops its items as well.
                Dim Package As DataRow = FindPackageByItem(CType(Item, DataRow))
                If Package IsNot Nothing AndAlso FalseIfNull(Package("Hidden")) Then Item("Hidden") = True
            Next

            'hide orders not having shipments that will be exported
            For Each order In m_Orders.Rows
                ' An order is hidden as soon as any one of its packages has no items, whatever the
                ' Hidden flags set above; for example, an order with one empty package and one
                ' filled package is hidden entirely.
                Dim PackagesByOrder As DataRow() = m_PackagesByGUIDOrder.FindDataRows(order("GUIDOrder"))
                If PackagesByOrder IsNot Nothing Then
                    For Each Package As DataRow In PackagesByOrder
                        If PackageHasNoItems(Package) Then
                            order("Hidden") = True
                            Exit For
                        End If
                    Next
                End If
            Next
            ' The note is only logged when at least 100 shipments were hidden; smaller counts are
            ' hidden without any log entry.
            If HideCount >= 100 Then State.Log.LogNote(HideCount & " shipments do not have items associated with them, therefore they won't be exported to the web store", Log.EntryType.InformationNote, False, Nothing, False)
            ' Set only after all four loops have finished, so a repeat call sees the work as done
            ' and returns straight away.
            m_HideShipmentsWithEmptyPackages = True
        End Sub
    End Class
End Namespace
