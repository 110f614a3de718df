' Builds an in-memory list of product-warehouse rows for assembly building. For each row it works
' out availability and a suggested build quantity from open sales order lines, bills of material
' and, optionally, unposted component transactions. Resync does the work in order: it reads the
' order lines, fetches the component tree level by level through GetComponents, and loads
' product-warehouse records. It then subtracts order demand down the tree, computes SuggestedQty,
' carries over earlier user edits and rebuilds a references table linking each product-warehouse
' to the documents behind it. Table, Find, GetDataRow, GetWorkOrderReferences, Update,
' CreateAssemblySession and the counts all read the fields Resync fills, so Resync must run before
' any of them. CreateAssemblySession turns checked rows into assembly transactions, clears their
' build fields, and then calls Resync again.
Option Explicit On
Imports System. _
       Data. _
       SqlClient
Imports System.Text
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.Sessions
Imports ACCTivateApp.MiscTables
Imports ACCTivateApp.Documents
Imports ACCTivateApp.Extensions

Namespace ACCTivateApp.ACCTivate

  Public Class WorkOrderDataSet
    Implements IWorkOrderDataSet

    ''' <summary>
    ''' Supplies the connections used by every query, by Update and by the transaction in
    ''' CreateAssemblySession.
    ''' </summary>
    Private m_Session As Session
    ''' <summary>
    ''' Result table of the last Resync, one row per loaded product-warehouse; Nothing until Resync
    ''' first runs, so Table returns Nothing and members that iterate it fail before then.
    ''' </summary>
    Private m_WorkOrders As DataTable
    ''' <summary>
    ''' One row per link between a product-warehouse and a source: LinkType "O" for a sales order,
    ''' "P" for a parent product in a bill of material, "INV" for an unposted inventory transaction
    ''' line; Qty may be null.
    ''' </summary>
    Private m_References As DataTable
    ''' <summary>
    ''' Sorted by GUIDProductWarehouse so FindRow can look up a work order by key; the next Resync
    ''' also uses it to find the previous row and copy user edits across.
    ''' </summary>
    Private m_WorkOrderByPW As DataView
    ''' <summary>
    ''' Sorted by GUIDProductWarehouse only, so FindRows returns every reference for a
    ''' product-warehouse whatever its link.
    ''' </summary>
    Private m_ReferenceByPW As DataView
    ''' <summary>
    ''' When true, Resync also loads every active non-stock or BoM assembly and the unposted
    ''' component lines. Available is then shown without the unposted quantity subtracted, and that
    ''' quantity goes in its own column.
    ''' </summary>
    Private m_IncludeAllActiveAssemblies As Boolean

    Public Sub New(ByVal Session As Session)

      m_Session = Session

    End Sub

    Public Property IncludeAllActiveAssemblies As Boolean
      Get
        Return m_IncludeAllActiveAssemblies
      End Get
      Set(ByVal Value As Boolean)
        ' Only stores the flag; nothing is re-queried until the next Resync.
        If Value = m_IncludeAllActiveAssemblies Then
          ' No action required.
        Else
          m_IncludeAllActiveAssemblies = Value
        End If
      End Set
    End Property

    ''' <summary>
    ''' Subtracts a demanded quantity, scaled by each component's per-parent quantity, from
    ''' Available on every work order row of each component, then recurses into that component's own
    ''' components. Example: a parent demand of 5 with a component quantity of 2 takes 10 from the
    ''' component; a sub-component with quantity 3 loses 30. GUIDProductWarehouses is the current
    ''' path, pushed on entry and popped on exit, so a cycle stops while a component reached through
    ''' two branches is decreased once per branch.
    ''' </summary>
    Private Sub DecreaseComponentAvailability(ByVal WorkOrdersByGUIDProductWarehouse As DataView,
                                              ByVal ComponentsByParentGUIDProduct As DataView,
                                              ByVal GUIDProductWarehouse As Guid,
                                              ByVal GUIDProduct As Guid,
                                              ByVal GUIDWarehouse As Guid,
                                              ByVal Quantity As Decimal,
                                              ByVal GUIDProductWarehouses As List(Of Guid))

      ' Push onto the path; the RemoveAt at the end pops it, so every recursive call must share
      ' this same list.
      GUIDProductWarehouses.Add(GUIDProductWarehouse)

      ' With zero or negative demand nothing below is touched, but the push and pop still happen
      ' so the path stays balanced.
      If Quantity > 0 Then

        ' The view is sorted by ParentGUIDProduct, so this returns each bill-of-material row whose
        ' parent is this product, whatever warehouse the parent is in.
        For Each ComponentView In ComponentsByParentGUIDProduct.FindRows(GUIDProduct)

          ' The parent's own work order row, if it was loaded; its ReferencedBySalesOrder flag is
          ' copied to the component rows below, or False is written when it is absent.
          Dim ParentRow = WorkOrdersByGUIDProductWarehouse.FindRow(GUIDProductWarehouse)

          With ComponentView.Row
            Dim GUIDProductWarehouse2 = .Value(Of Guid)("GUIDProductWarehouse")
            Dim GUIDProduct2 = .Value(Of Guid)("GUIDProduct")
            Dim GUIDWarehouse2 = .Value(Of Guid)("GUIDWarehouse")
            ' The component's requirement on this branch: per-parent quantity times the parent's
            ' demand.
            Dim Quantity2 = CDec2(.Value(Of Decimal?)("ComponentQuantity")) * Quantity

            ' A component already on the current path would recurse forever, so it is skipped.
            If GUIDProductWarehouses.Contains(GUIDProductWarehouse2) Then
              'skip
            Else

              Dim WorkOrderViews = WorkOrdersByGUIDProductWarehouse.FindRows(GUIDProductWarehouse2)

              If WorkOrderViews IsNot Nothing AndAlso WorkOrderViews.Length > 0 Then

                For Each WorkOrderView In WorkOrderViews

                  With WorkOrderView
                    ' Each work order row found for the component's product-warehouse is reduced
                    ' by the same amount.
                    .Item("Available") -= Quantity2
                  End With
                  ' Marks the component as needed by a sales order whenever its parent was.
                  WorkOrderView.Item("ReferencedBySalesOrder") = If(ParentRow Is Nothing, False, ParentRow.Item("ReferencedBySalesOrder"))

                Next

              End If

              ' The recursion runs even when the component has no work order row, so deeper
              ' components are still reduced.
              DecreaseComponentAvailability(WorkOrdersByGUIDProductWarehouse,
                                            ComponentsByParentGUIDProduct,
                                            GUIDProductWarehouse2,
                                            GUIDProduct2,
                                            GUIDWarehouse2,
                                            Quantity2,
                                            GUIDProductWarehouses)

            End If
          End With

        Next

      End If

      ' Pops this call's entry so that sibling branches may pass through the same
      ' product-warehouse again.
      GUIDProductWarehouses.RemoveAt(GUIDProductWarehouses.Count - 1)

    End Sub

    ''' <summary>
    ''' Returns a "pws.GUIDProductWarehouse IN (...)" fragment for GetWorkOrderRecords. For a
    ''' Nothing or empty list it returns "1=0", so the query selects no rows instead of becoming
    ''' invalid SQL.
    ''' </summary>
    Protected Function GUIDProductWarehouseInWhereClause(ByVal GUIDProductWarehouses As List(Of Guid)) As String

      Dim PartialWhere As New Text.StringBuilder

      WhereGUIDProductWarehouseIn(PartialWhere, "pws.", GUIDProductWarehouses)

      If PartialWhere.Length = 0 _
        Then PartialWhere.Append("1=0")

      Return PartialWhere.ToString

    End Function

    ''' <summary>
    ''' Loads product-warehouse summary rows, joined with the product and with unposted component
    ''' totals. WhereClause is pasted in unchanged and may refer to the aliases pws and p; rows come
    ''' back ordered by ProductID, Warehouse and Qty.
    ''' </summary>
    Protected Function GetWorkOrderRecords(ByVal WhereClause As String) As DataTable

      Dim ConnectionsService = m_Session.Connections

      Dim sSQL As String
      ' With the flag off, unposted component quantity is taken out of Available and
      ' UnpostedComponentQuantity is 0; with it on, Available is raw and the quantity appears
      ' separately. Example: Available 20 and unposted 5 give 15 and 0 when off, 20 and 5 when on.
      ' Qty comes from BuildQty, which Update writes back; Status is 1 only for an active,
      ' undeleted row.
      sSQL = "SELECT " &
             "pws.GUIDProductWarehouse, " &
             "pws.GUIDProduct, " &
             "pws.GUIDWarehouse, " &
             "pws.ProductID, " &
             "pws.Description, " &
             "pws.Warehouse, " &
             "pws.QuantityOnOrder, " &
             "COALESCE(pws.Available, 0)" &
             If(Not IncludeAllActiveAssemblies,
                " - COALESCE(ucs.Quantity, 0)",
                "") &
             " AS Available," &
             If(IncludeAllActiveAssemblies,
                "COALESCE(ucs.Quantity, 0)",
                "CAST(0 AS DECIMAL(19,7))") &
             " AS UnpostedComponentQuantity, " &
             "pws.QtyToReorder, " &
             "pws.BuildQty AS Qty, " &
             "pws.BuildChecked, " &
             "pws.QtyOnHand, " &
             "pws.QtyReserved AS Reserved, " &
             "pws.ReorderPoint AS MinStkQty, " &
             "pws.StockingLevel AS MaxStkQty, " &
             "NULL AS LeadTime, " &
             "p.InventoryControlType, " &
             "p.Unit, " &
             "CASE WHEN p.[Status] <> 0 AND pws.[Deleted]=0 THEN 1 ELSE 0 END AS Status " &
             "FROM ProductWarehouseSummary pws " &
             "INNER JOIN tbProduct p ON p.GUIDProduct = pws.GUIDProduct " &
             "LEFT JOIN UnpostedComponentSummary ucs ON ucs.GUIDProduct = pws.GUIDProduct AND ucs.GUIDWarehouse = pws.GUIDWarehouse " &
             "WHERE " & WhereClause &
             " ORDER BY ProductID, Warehouse, Qty"

      Return ConnectionsService.ReturnDataTable(sSQL, "WorkOrders", False)

    End Function

    ''' <summary>
    ''' Fetches the bill-of-material tree breadth first. Each pass queries the components of the
    ''' current products, merges them into one table, records those products as fetched and moves on
    ''' to the component products not yet fetched, so each product is queried at most once and
    ''' cycles end. Returns Nothing when ToGet is empty.
    ''' </summary>
    Protected Function GetComponents(ByVal ToGet As List(Of Guid)) As DataTable

      Dim ConnectionsService = m_Session.Connections

      Dim DataTable As DataTable = Nothing

      Dim ComponentGUIDProduct As String

      Dim Got As New List(Of Guid)

      ' Got is still empty here, so this only removes duplicates and makes a new list, leaving the
      ' caller's list untouched when ToGet is reassigned below.
      ToGet = ToGet.Except(Got).ToList

      While ToGet.Count > 0

        ComponentGUIDProduct = GUIDListToString(ToGet)

        Dim sSQL1 As String
        ' The AssemblyType filter applies to the component product, so components of other types
        ' are dropped and their own components are never explored. The inner join to
        ' tbProductWarehouse also drops components with no row in their component warehouse.
        sSQL1 = "SELECT pc.GUIDProduct AS ParentGUIDProduct, p2.ProductID AS ParentProductID, p.ProductID, componentpw.GUIDProductWarehouse, pc.ComponentGUIDProduct AS GUIDProduct, pc.GUIDComponentWarehouse AS GUIDWarehouse, pc.Quantity AS ComponentQuantity " &
                "FROM tbProductComponent pc " &
                "INNER JOIN tbProduct p ON p.GUIDProduct = pc.ComponentGUIDProduct " &
                "INNER JOIN tbProduct p2 ON p2.GUIDProduct = pc.GUIDProduct " &
                "INNER JOIN tbProductWarehouse componentpw ON componentpw.GUIDProduct = pc.ComponentGUIDProduct AND componentpw.GUIDWarehouse = pc.GUIDComponentWarehouse " &
                "WHERE pc.GUIDProduct IN (" & ComponentGUIDProduct & ")" &
                " AND p.AssemblyType IN ('A', 'C', 'V')"

        Dim LevelComponents = ConnectionsService.ReturnDataTable(sSQL1, "Components", False)
        LevelComponents.Columns.Add("Quantity", GetType(Decimal))

        ' The first level becomes the result table itself; later levels are merged into it.
        Me.Merge(DataTable, LevelComponents)

        Got.AddRange(ToGet)

        ' The next level is the component products found at this level, minus every product
        ' already queried.
        ToGet = LevelComponents.UniqueValues(Of Guid)("GUIDProduct").Except(Got).ToList

      End While

      Return DataTable

    End Function

    ''' <summary>
    ''' Lazily starts a table: a Nothing destination takes the source table itself, otherwise the
    ''' rows are merged in.
    ''' </summary>
    Protected Sub Merge(ByRef Destination As DataTable, ByVal Source As DataTable)

      If Destination Is Nothing _
        Then
        Destination = Source
      Else
        Destination.Merge(Source)
      End If

    End Sub

    ''' <summary>
    ''' Debug output only: lists rows whose ProductID starts with "Assem", with Available,
    ''' SuggestedQty and the sales-order flag in fixed-width columns. Debug.Print produces output
    ''' only in debug builds.
    ''' </summary>
    Protected Sub DebugDisplayWorkOrders(ByVal WorkOrders As DataTable, ByVal Message As String)

      ' Prints decimals without trailing zeros and anything else, such as DBNull, as blank.
      Dim QtyStr = Function(X As Object) If(TypeOf X Is Decimal, CDec(X).ToString("0.#############################"), "")


      Debug.Print(Message)
      Debug.Print(String.Format("{0,-20}{1,-4}{2,6}{3,6}{4,5}", "Product ID", "W/H", "Avail", "Sugg", "OnSO"))
      For Each Row As DataRow In WorkOrders.Rows
        If CStr2(Row.Item("ProductID")).StartsWith("Assem") Then
          Debug.Print(String.Format("{0,-20}{1,-4}{2,6}{3,6}{4,5}", CStr2(Row.Item("ProductID")), CStr2(Row.Item("Warehouse")), QtyStr(Row.Item("Available")), QtyStr(Row.Item("SuggestedQty")), If(FalseIfNull(Row.Item("ReferencedBySalesOrder")), "t", "f")))
        End If
      Next

      Debug.Print("")
      Debug.Print("")

    End Sub

    ''' <summary>
    ''' Rebuilds the work order and reference tables from the database. DiscardQtys set to false
    ''' keeps Qty and BuildChecked values the user changed since the previous Resync; set to true,
    ''' it drops them.
    ''' </summary>
    Public Sub Resync(ByVal DiscardQtys As Boolean)

      Dim MainWhereClause
      ' Order lines that drive demand: sales order types 'S' and 'O' with status 'S', no credit
      ' warning icon, an assembly-type product, a positive ordered quantity and line type 'P'. The
      ' backordered quantity becomes QtyToBuild.
      MainWhereClause = "(o.[Type] IN ('S', 'O') AND o.OrderStatus IN ('S') AND oms.CreditWarningIcon = 0 AND p.AssemblyType IN ('A', 'C', 'V') AND od.QtyOrdered > 0 AND od.LineType IN ('P'))"

      Dim ConnectionsService = m_Session.Connections

      Dim sSQL As String

      sSQL = "SELECT od.ProductID, w.WarehouseID, o.OrderNumber, od.QtyBackordered AS QtyToBuild, pw.GUIDProductWarehouse, od.GUIDProduct, od.GUIDWarehouse, od.GUIDOrder, od.GUIDOrderDetail " &
             "FROM tbOrders o " &
             "INNER JOIN OrderManagementSummary oms ON oms.GUIDOrder = o.GUIDOrder " &
             "INNER JOIN tbOrderDetail od ON od.GUIDOrder = o.GUIDOrder " &
             "INNER JOIN tbProductWarehouse pw ON pw.GUIDWarehouse = od.GUIDWarehouse AND pw.GUIDProduct = od.GUIDProduct " &
             "INNER JOIN tbWarehouse w ON w.GUIDWarehouse = od.GUIDWarehouse " &
             "INNER JOIN tbProduct p ON p.GUIDProduct = od.GUIDProduct " &
             "WHERE " &
             MainWhereClause

      Dim OrderDetailTable = ConnectionsService.ReturnDataTable(sSQL, "OrderDetails", False)

      ' Distinct product-warehouses and products from the order lines seed the work order query
      ' and the component fetch.
      Dim UniqueGUIDProductWarehouses = OrderDetailTable.UniqueValues(Of Guid)("GUIDProductWarehouse")
      Dim UniqueGUIDProducts = OrderDetailTable.UniqueValues(Of Guid)("GUIDProduct")

      Dim UnpostedComponentTable As DataTable = Nothing

      If IncludeAllActiveAssemblies Then
        ' Component lines ('C') of unposted, non-voided inventory transactions, each paired with
        ' the parent line ('P') of the same transaction. A null Quantity becomes AssemblyQuantity
        ' times the parent's quantity per assembly, with a ratio of 1 when the parent's
        ' AssemblyQuantity is 0 or null. Example: AssemblyQuantity 3 with a parent of 6 per 2
        ' gives 9; if that product is null, Quantity falls back to 1.
        sSQL = "SELECT " &
               "d.GUIDINVTransactionDetail " &
               ",d.RegNumber " &
               ",d.TransactionNumber " &
               ",CAST(d.RegNumber AS VARCHAR(MAX)) + '-' + CAST(d.TransactionNumber AS VARCHAR(MAX)) AS DocumentNumber " &
               ",pw.GUIDProduct " &
               ",pw.GUIDWarehouse " &
               ",pw.GUIDProductWarehouse " &
               ",COALESCE(d.Quantity, d.AssemblyQuantity * NULLIF(CASE WHEN COALESCE(pd.AssemblyQuantity, 0) <> 0 THEN CAST(pd.Quantity / pd.AssemblyQuantity AS DECIMAL(19,7)) ELSE 1 END, 0), 1) AS Quantity " &
               ",pd.GUIDProduct AS ParentGUIDProduct " &
               ",t.GUIDWarehouse AS ParentGUIDWarehouse " &
               ",ppw.GUIDProductWarehouse AS ParentGUIDProductWarehouse " &
               "FROM tbINVTransactionDetail d " &
               "INNER JOIN tbProduct p ON p.GUIDProduct=d.GUIDProduct " &
               "INNER JOIN tbProductWarehouse pw ON pw.GUIDProduct=d.GUIDProduct AND pw.GUIDWarehouse=d.GUIDWarehouse " &
               "INNER JOIN tbINVRegister AS r ON r.RegNumber=d.RegNumber " &
               "INNER JOIN tbINVTransaction AS t ON t.RegNumber=d.RegNumber AND t.TransactionNumber=d.TransactionNumber " &
               "INNER JOIN tbINVTransactionDetail AS pd ON pd.RegNumber=d.RegNumber AND pd.TransactionNumber=d.TransactionNumber AND pd.TransactionType='P' " &
               "INNER JOIN tbProductWarehouse AS ppw ON ppw.GUIDProduct=pd.GUIDProduct AND ppw.GUIDWarehouse=t.GUIDWarehouse " &
               "WHERE d.TransactionType='C' AND d.PostedToInv=0 AND r.VoidedBy IS NULL"

        UnpostedComponentTable = ConnectionsService.ReturnDataTable(sSQL, "UnpostedComponents", False)
      End If

      Dim AllWorkOrders As DataTable = Nothing
      Dim UnpostedComponentView As DataView = Nothing

      If IncludeAllActiveAssemblies Then

        ' Loads every active non-stock or BoM assembly. The NOT fragment comes from
        ' UniqueGUIDProducts; when that list is empty it reads NOT (1=0) and excludes nothing.
        Dim WorkOrderTable = GetWorkOrderRecords("(" &
                                                 "NOT (" & Me.GUIDProductWarehouseInWhereClause(UniqueGUIDProducts) & ")" &
                                                 " AND (p.[Status] <> 0 AND p.[MaintainInventoryType] IN (" & CInt(InventoryControlTypes.NonStock) & "," & CInt(InventoryControlTypes.AssemblyBoM) & ") AND p.[AssemblyType] IN ('A', 'C', 'V'))" &
                                                 ")")

        Me.Merge(AllWorkOrders, WorkOrderTable)
        ' Adds these products so that their components are fetched too.
        UniqueGUIDProducts.AddUnique(WorkOrderTable.UniqueValues(Of Guid)("GUIDProduct"))

        Dim Tmp As New List(Of Guid)

        UnpostedComponentView = New DataView(WorkOrderTable, "UnpostedComponentQuantity<0", "", DataViewRowState.CurrentRows)
        For Each Row In UnpostedComponentView
          Tmp.Add(Row("GUIDProduct"))
        Next

        UniqueGUIDProducts.AddUnique(Tmp)

      End If

      Dim ComponentsTable As DataTable = Nothing 'By PW
      Dim ComponentsByParentGUIDProduct As DataView = Nothing 'By Parent GuidProduct

      If True Then
        ' Fetches the component tree for the order products plus, with the flag on, every loaded
        ' assembly.
        ComponentsTable = GetComponents(UniqueGUIDProducts)

        If ComponentsTable IsNot Nothing Then
          ' Sorting by ParentGUIDProduct lets the recursive walkers find a product's components
          ' with FindRows.
          ComponentsByParentGUIDProduct = New DataView(ComponentsTable,
                                                     "",
                                                     "ParentGUIDProduct",
                                                     DataViewRowState.CurrentRows)
        End If

      End If

      If ComponentsTable IsNot Nothing Then
        ' Component product-warehouses are loaded as work order rows too, so their availability
        ' can be reduced.
        UniqueGUIDProductWarehouses.AddUnique(ComponentsTable.UniqueValues(Of Guid)("GUIDProductWarehouse"))
      End If

      If AllWorkOrders IsNot Nothing Then
        ' Drops product-warehouses the all-assemblies query already loaded, so the second query
        ' does not add them again.
        UniqueGUIDProductWarehouses = UniqueGUIDProductWarehouses.Except(AllWorkOrders.UniqueValues(Of Guid)("GUIDProductWarehouse")).ToList
      End If

      ' After this Merge, AllWorkOrders holds at least the first loaded table; the column
      ' additions below rely on it being set.
      Merge(AllWorkOrders, GetWorkOrderRecords(GUIDProductWarehouseInWhereClause(UniqueGUIDProductWarehouses)))

      AllWorkOrders.Columns.Add("SuggestedQty", GetType(Decimal))
      ' Computed column, true when a checked row's build Qty is below the suggestion; for example,
      ' Qty 3, SuggestedQty 5 and BuildChecked true give true.
      AllWorkOrders.Columns.Add("WarningIcon", GetType(Boolean), "ISNULL(Qty, 0) < ISNULL(SuggestedQty, 0) AND ISNULL(BuildChecked, 0) <> 0")
      ' Defaults to False so that rows the loops below never mark still read as not referenced.
      AllWorkOrders.Columns.Add("ReferencedBySalesOrder", GetType(Boolean)).DefaultValue = False

      ' Sorted by GUIDProductWarehouse for the lookups below; it is stored afterwards as
      ' m_WorkOrderByPW.
      Dim WorkOrderView = New DataView(AllWorkOrders, "", "GUIDProductWarehouse", DataViewRowState.CurrentRows)

      ' Path stack for DecreaseComponentAvailability; each call pops what it pushes, so the list
      ' is empty again between order lines.
      Dim GUIDProductWarehouses As New List(Of Guid)

      ' Runs only when the earlier fetch returned Nothing.
      If ComponentsTable Is Nothing Then

        ComponentsTable = GetComponents(UniqueGUIDProducts)

        If ComponentsTable IsNot Nothing Then

          ComponentsByParentGUIDProduct = New DataView(ComponentsTable,
                                                     "",
                                                     "ParentGUIDProduct",
                                                     DataViewRowState.CurrentRows)

        End If

      End If

      Me.DebugDisplayWorkOrders(AllWorkOrders, "Initial Work Orders")

      For Each Row In OrderDetailTable.Rows
        ' Mark all of the ProductWarehouses that affect what we want to display
        Dim WorkOrderRows = FindDataRows(WorkOrderView, Row("GUIDProductWarehouse"))
        ' Only the first matching row is flagged; an empty array has an upper bound of -1.
        If WorkOrderRows IsNot Nothing AndAlso Not UBound(WorkOrderRows) < 0 Then
          WorkOrderRows(0)("ReferencedBySalesOrder") = True
        End If
      Next

      If ComponentsTable IsNot Nothing AndAlso ComponentsByParentGUIDProduct IsNot Nothing Then

        ' Propagate the subtraction from Availability of LIs to components

        For Each Row In OrderDetailTable.Rows
          ' Each order line's backordered quantity is subtracted from its components, recursively;
          ' the line's own product row is not reduced here.
          DecreaseComponentAvailability(WorkOrderView,
                                        ComponentsByParentGUIDProduct,
                                        Row("GUIDProductWarehouse"),
                                        Row("GUIDProduct"),
                                        Row("GUIDWarehouse"),
                                        Row("QtyToBuild"),
                                        GUIDProductWarehouses)
        Next
      End If

      ' SuggestedQty is 0 when Available plus on-order reaches the minimum. Otherwise it fills up
      ' to the maximum, but never below QtyToReorder; Min and Max are swapped if stored reversed.
      ' Example: Available 2, on order 1, Min 5, Max 10, reorder 4 gives 3 < 5, so max(10-2-1, 4)
      ' = 7.
      For Each Row In AllWorkOrders.Rows

        Dim QtyOnHand = ZeroIfNull(Row("Available"))
        Dim QtyOrder = ZeroIfNull(Row("QuantityOnOrder"))
        Dim Min = Math.Min(ZeroIfNull(Row("MinStkQty")), ZeroIfNull(Row("MaxStkQty")))
        Dim Max = Math.Max(ZeroIfNull(Row("MinStkQty")), ZeroIfNull(Row("MaxStkQty")))
        Dim QtyToReorder = ZeroIfNull(Row("QtyToReorder"))

        Row("SuggestedQty") = If(QtyOnHand + QtyOrder >= Min, 0, Math.Max((Max - QtyOnHand) - QtyOrder, QtyToReorder))

      Next

      Me.DebugDisplayWorkOrders(AllWorkOrders, "After computing suggested qty")

      ' Makes the computed values the baseline, so only later user edits count as changes for the
      ' Modified check below and for Update.
      AllWorkOrders.AcceptChanges()

      ' Copies Qty and BuildChecked from the previous table when the old row shows Qty as
      ' modified; those assignments leave the new row modified, so Update will still save them.
      If Not DiscardQtys AndAlso Me.m_WorkOrders IsNot Nothing Then
        Dim Col = m_WorkOrders.Columns("Qty")
        For Each NewRow As DataRow In AllWorkOrders.Rows
          Dim OldRow = Me.m_WorkOrderByPW.FindRow(NewRow.Item("GUIDProductWarehouse"))
          If OldRow IsNot Nothing Then
            If OldRow.Modified(Col) Then
              NewRow.Item("Qty") = OldRow.Item("Qty")
              NewRow.Item("BuildChecked") = OldRow.Item("BuildChecked")
            End If
          End If
        Next
      End If

      ' The references table is rebuilt from scratch on every Resync.
      m_References = New DataTable("References")

      m_References.Columns.Add("GUIDProduct", GetType(Guid))
      m_References.Columns.Add("GUIDWarehouse", GetType(Guid))
      m_References.Columns.Add("GUIDProductWarehouse", GetType(Guid))
      m_References.Columns.Add("DocNumber", GetType(String))
      m_References.Columns.Add("LinkType", GetType(String))
      m_References.Columns.Add("GUIDLink", GetType(Guid))
      m_References.Columns.Add("Qty", GetType(Decimal))

      ' Copies the product, warehouse and product-warehouse keys from a source row. An empty
      ' QtyCol leaves Qty as DBNull, and NegateQty flips its sign.
      Dim AddToReferencesTable As Action(Of DataRow, String, String, String, String, Boolean) =
        Sub(FromRow As DataRow, LinkType As String, LinkCol As String, DocNumberCol As String, QtyCol As String, NegateQty As Boolean)
          Dim NewReferencesRow = m_References.NewRow
          NewReferencesRow.Item("GUIDProduct") = FromRow.Item("GUIDProduct")
          NewReferencesRow.Item("GUIDWarehouse") = FromRow.Item("GUIDWarehouse")
          NewReferencesRow.Item("GUIDProductWarehouse") = FromRow.Item("GUIDProductWarehouse")
          NewReferencesRow.Item("LinkType") = LinkType
          NewReferencesRow.Item("GUIDLink") = FromRow.Item(LinkCol)
          NewReferencesRow.Item("DocNumber") = FromRow.Item(DocNumberCol)
          If QtyCol <> "" Then
            NewReferencesRow.Item("Qty") = If(NegateQty, -ZeroIfNull(FromRow(QtyCol)), ZeroIfNull(FromRow(QtyCol)))
          Else
            NewReferencesRow.Item("Qty") = DBNull.Value
          End If
          m_References.Rows.Add(NewReferencesRow)

        End Sub

      ' Show Sales Orders
      For Each Row In OrderDetailTable.Rows
        ' Each order line links its own product-warehouse to the order with the backordered
        ' quantity.
        AddToReferencesTable(Row, "O", "GUIDOrder", "OrderNumber", "QtyToBuild", False)
      Next

      ' Now, Show Purchases coming in
      If ComponentsTable IsNot Nothing Then
        For Each Row In ComponentsTable.Rows
          ' Each bill-of-material row links the component to its parent: GUIDLink is the parent
          ' product GUID, DocNumber the parent ProductID, and Qty is left null.
          AddToReferencesTable(Row, "P", "ParentGUIDProduct", "ParentProductID", "", False)
        Next
      End If

      If ComponentsByParentGUIDProduct IsNot Nothing Then
        ' Keyed on product-warehouse plus link, so the propagators can find the existing row for a
        ' component and document and add to it instead of creating a duplicate.
        Dim ReferenceView = New DataView(m_References, "", "GUIDProductWarehouse, GUIDLink", DataViewRowState.CurrentRows)

        If OrderDetailTable IsNot Nothing AndAlso IncludeAllActiveAssemblies Then
          For Each Row In OrderDetailTable.Rows
            ' With the flag on, each order's quantity is also carried down the component tree as
            ' "O" references.
            PropagateReferenceQtysToComponents(ReferenceView,
                                               ComponentsByParentGUIDProduct,
                                               Row.Item("GUIDProduct"),
                                               Row.Item("GUIDWarehouse"),
                                               Row.Item("GUIDProductWarehouse"),
                                               ZeroIfNull(Row.Item("QtyToBuild")),
                                               "O",
                                               Row.Item("OrderNumber"),
                                               Row.Item("GUIDOrder"))
          Next
        End If

        If UnpostedComponentTable IsNot Nothing Then
          For Each Row In UnpostedComponentTable.Rows
            ' Unposted component lines appear as negative quantities, since that stock is already
            ' being consumed.
            AddToReferencesTable(Row, "INV", "GUIDINVTransactionDetail", "DocumentNumber", "Quantity", True)
          Next

          If IncludeAllActiveAssemblies Then
            ' Carries each unposted line's negative quantity on down to its own components.
            For Each Row In UnpostedComponentTable.Rows
              ' ComponentsByParentGUIDProduct should contain the purchases needed
              ' for the order as well.
              PropagateComponentQtys(ReferenceView,
                                     ComponentsByParentGUIDProduct,
                                     Row)
            Next
          End If
        End If
      End If

      ' Resets row states so the added reference rows carry no pending changes.
      Me.m_References.AcceptChanges()

      ' m_WorkOrders and both views are replaced only here, so lookups keep using the previous
      ' results until Resync reaches this point.
      m_WorkOrders = AllWorkOrders
      m_WorkOrderByPW = WorkOrderView
      m_ReferenceByPW = New DataView(m_References, "", "GUIDProductWarehouse", DataViewRowState.CurrentRows)

    End Sub

    ''' <summary>
    ''' For every component of GUIDProduct, adds QtyToBuild times ComponentQuantity to the reference
    ''' row for that component and document, creating the row if none exists, then recurses with the
    ''' scaled quantity. Example: ordering 4 of a parent whose component quantity is 2 adds 8; a
    ''' sub-component with quantity 0.5 gets 4. GUIDProductList is a path stack by product that
    ''' stops cycles.
    ''' </summary>
    Private Shared Sub PropagateReferenceQtysToComponents(ReferenceView As DataView,
                                                          ComponentsByParentGUIDProduct As DataView,
                                                          GUIDProduct As Guid,
                                                          GUIDWarehouse As Guid,
                                                          GUIDProductWarehouse As Guid,
                                                          QtyToBuild As Decimal, ' Parent Qty to Build
                                                          LinkType As String,
                                                          DocumentNumber As String,
                                                          GUIDLink As Guid,
                                                          Optional GUIDProductList As List(Of Guid) = Nothing)

      ' The first call creates the list; recursive calls pass the same one along.
      If GUIDProductList Is Nothing Then
        GUIDProductList = New List(Of Guid)
      ElseIf GUIDProductList.Contains(GUIDProduct) Then
        Return
      End If

      GUIDProductList.Add(GUIDProduct)

      ' Now, go through and propage the reference qty by component
      ' If a purchase order exists for the component, then the line won't appear
      ' in the display, but the reference qty can be increased.

      For Each PurchaseRow In ComponentsByParentGUIDProduct.FindRows(GUIDProduct)

        Dim RowExists = False

        ' Propagate to the component.
        Dim AdditionalQtyToBuild = QtyToBuild * ZeroIfNull(PurchaseRow("ComponentQuantity"))
        ' Every row matching both the component product-warehouse and this link is increased by
        ' the same amount.
        For Each ReferenceRow In ReferenceView.FindRows(New Object() {PurchaseRow("GUIDProductWarehouse"), GUIDLink})
          RowExists = True
          ReferenceRow("Qty") = CDec2(ReferenceRow("Qty"), 0) + AdditionalQtyToBuild
        Next

        If Not RowExists Then

          ' It doesn't already exist; add a new row to the reference table.

          Dim NewReferencesTable = ReferenceView.Table

          Dim NewReferencesRow = NewReferencesTable.NewRow
          NewReferencesRow.Item("GUIDProduct") = PurchaseRow("GUIDProduct")
          NewReferencesRow.Item("GUIDWarehouse") = PurchaseRow("GUIDWarehouse")
          NewReferencesRow.Item("GUIDProductWarehouse") = PurchaseRow("GUIDProductWarehouse")
          NewReferencesRow.Item("LinkType") = LinkType
          NewReferencesRow.Item("GUIDLink") = GUIDLink
          NewReferencesRow.Item("DocNumber") = DocumentNumber
          NewReferencesRow.Item("Qty") = AdditionalQtyToBuild
          NewReferencesTable.Rows.Add(NewReferencesRow)

        End If

        ' Recursion continues with the component's scaled quantity, so each level multiplies by
        ' its own component quantity.
        PropagateReferenceQtysToComponents(ReferenceView, ComponentsByParentGUIDProduct, PurchaseRow.Item("GUIDProduct"), PurchaseRow.Item("GUIDWarehouse"), PurchaseRow.Item("GUIDProductWarehouse"), AdditionalQtyToBuild, LinkType, DocumentNumber, GUIDLink, GUIDProductList)

      Next

      ' Popping lets another branch reach the same product again.
      GUIDProductList.Remove(GUIDProduct)

    End Sub

    ''' <summary>
    ''' Adds an unposted component line's quantity, negated, to the "INV" reference for its
    ''' product-warehouse and transaction line, then repeats for that product's components, scaled
    ''' by each ComponentQuantity. Example: a quantity of 6 with a component quantity of 2 records
    ''' -6 on the line's product and -12 on the component.
    ''' </summary>
    Private Sub PropagateComponentQtys(ReferenceView As DataView, ComponentsByParentGUIDProduct As DataView, UnpostedComponentRow As DataRow)

      Dim GUIDLink As Guid = UnpostedComponentRow("GUIDINVTransactionDetail")
      Dim DocumentNumber As String = CStr2(UnpostedComponentRow("DocumentNumber"))

      ' Negate; bring the reference qty to 0 as we receive inventory.

      Dim DecreaseReferencedQty As Action(Of Guid, Guid, Guid, Decimal) =
        Sub(GUIDProduct As Guid, GUIDWarehouse As Guid, GUIDProductWarehouse As Guid, Qty As Decimal)

          ' Only the first matching reference row is adjusted.
          Dim Rows = ReferenceView.FindDataRows(New Object() {GUIDProductWarehouse, GUIDLink})
          If Rows IsNot Nothing AndAlso Rows.Length > 0 Then
            Rows(0).Item("Qty") = CDec2(Rows(0).Item("Qty"), 0) + Qty
          Else
            Dim NewReferenceRow = ReferenceView.Table.NewRow
            NewReferenceRow("GUIDProduct") = GUIDProduct
            NewReferenceRow("GUIDWarehouse") = GUIDWarehouse
            NewReferenceRow("GUIDProductWarehouse") = GUIDProductWarehouse
            NewReferenceRow("DocNumber") = DocumentNumber
            NewReferenceRow("LinkType") = "INV"
            NewReferenceRow("GUIDLink") = GUIDLink
            NewReferenceRow.Item("Qty") = Qty
            ReferenceView.Table.Rows.Add(NewReferenceRow)
          End If

          Dim Purchases = ComponentsByParentGUIDProduct.FindDataRows(GUIDProduct)

          If Purchases IsNot Nothing Then

            For Each PurchaseRow In Purchases
              ' Qty is already negative, so each component's reference quantity is scaled and
              ' stays negative.
              DecreaseReferencedQty(PurchaseRow.Item("GUIDProduct"), PurchaseRow.Item("GUIDWarehouse"), PurchaseRow.Item("GUIDProductWarehouse"), PurchaseRow.Item("ComponentQuantity") * Qty)
            Next

          End If

        End Sub

      ' The starting quantity is negated; a null quantity counts as 0.
      DecreaseReferencedQty(UnpostedComponentRow("GUIDProduct"), UnpostedComponentRow("GUIDWarehouse"), UnpostedComponentRow("GUIDProductWarehouse"), -ZeroIfNull(UnpostedComponentRow("Quantity")))

    End Sub

    ''' <summary>
    ''' The interface version always keeps the user's edited quantities.
    ''' </summary>
    Private Sub Resync() Implements IWorkOrderDataSet.Resync

      Me.Resync(False)

    End Sub

    ''' <summary>
    ''' Appends a complete "GUIDProductWarehouse IN ('{...}', ...)" list after Prefix; a Nothing or
    ''' empty list leaves Expression unchanged.
    ''' </summary>
    Private Sub WhereGUIDProductWarehouseIn(ByVal Expression As StringBuilder, ByVal Prefix As String, ByVal GUIDProductWarehouses As List(Of Guid))
      If GUIDProductWarehouses IsNot Nothing AndAlso GUIDProductWarehouses.Count > 0 Then
        Expression.Append(Prefix)
        Expression.Append("GUIDProductWarehouse IN (")
        For Ind As Integer = 0 To GUIDProductWarehouses.Count - 1
          If Ind <> 0 Then
            Expression.Append(", ")
          End If
          Expression.Append("'{")
          Expression.Append(GUIDProductWarehouses(Ind))
          Expression.Append("}'")
        Next
        Expression.Append(")")
      End If
    End Sub

    ''' <summary>
    ''' Incremental form: an empty builder marks the first call, which writes Prefix and opens the
    ''' list, and each call appends one GUID. WhereGUIDProductWarehouseEnd closes the list, so the
    ''' builder must start empty and be touched only by these helpers.
    ''' </summary>
    Private Sub WhereGUIDProductWarehouseIn(ByVal Expression As StringBuilder, ByVal Prefix As String, Row As DataRow)
      If Expression.Length = 0 Then
        Expression.Append(Prefix)
        Expression.Append("GUIDProductWarehouse IN (")
      Else
        Expression.Append(", ")
      End If
      Expression.Append("'{")
      Expression.Append(Row("GUIDProductWarehouse"))
      Expression.Append("}'")
    End Sub

    ''' <summary>
    ''' Closes the list only if an entry was added, so an empty builder stays empty and callers can
    ''' test its length.
    ''' </summary>
    Private Sub WhereGUIDProductWarehouseEnd(ByVal Expression As StringBuilder)
      If Expression.Length > 0 Then
        Expression.Append(")")
      End If
    End Sub

    ''' <summary>
    ''' Returns the table from the last Resync, or Nothing before the first one.
    ''' </summary>
    Public ReadOnly Property Table As Object Implements IWorkOrderDataSet.Table
      Get
        Return m_WorkOrders
      End Get
    End Property


    ''' <summary>
    ''' Formats GUIDs as a comma-separated list of quoted, braced values for an SQL IN clause; empty
    ''' input gives an empty string.
    ''' </summary>
    Private Shared Function GUIDListToString(ByVal Values As IEnumerable(Of Guid)) As String
      Dim ToReturn As New System.Text.StringBuilder
      For Each Value As Guid In Values
        If ToReturn.Length > 0 Then
          ToReturn.Append(", ")
        End If
        ToReturn.Append("'{")
        ToReturn.Append(Value.ToString)
        ToReturn.Append("}'")
      Next
      Return ToReturn.ToString
    End Function

    ''' <summary>
    ''' Copies every reference for one product-warehouse into a new table, or returns Nothing when
    ''' there are none.
    ''' </summary>
    Public Function GetWorkOrderReferences(GUIDProductWarehouse As Guid) As DataTable
      Dim Rows = m_ReferenceByPW.FindDataRows(GUIDProductWarehouse)
      If Rows IsNot Nothing AndAlso Rows.Count > 0 Then
        Return Rows.CopyToDataTable
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Interface adapter: parses the string key, then returns the table through the ByRef argument.
    ''' </summary>
    Private Sub GetWorkOrderReferences(GUIDProductWarehouse As String, ByRef Result As Object) Implements IWorkOrderDataSet.GetWorkOrderReferences
      Result = GetWorkOrderReferences(ToGuid(GUIDProductWarehouse))
    End Sub

    Public Function GetDataRow(GUIDProductWarehouse As Guid) As System.Data.DataRow
      Return m_WorkOrderByPW.FindRow(GUIDProductWarehouse)
    End Function

    Private Function GetDataRow(GUIDProductWarehouse As String) As Object Implements IWorkOrderDataSet.GetDataRow
      Return GetDataRow(ToGuid(GUIDProductWarehouse))
    End Function

    ''' <summary>
    ''' Writes Qty and BuildChecked back to BuildQty and BuildChecked. The adapter runs the UPDATE
    ''' only for rows in the Modified state, so rows unchanged since the last AcceptChanges are
    ''' skipped.
    ''' </summary>
    Public Sub Update()

      Dim DA As New SqlDataAdapter
      Dim CMD As New SqlCommand("UPDATE tbProductWarehouse SET BuildQty=@Qty, BuildChecked=@BuildChecked WHERE GUIDProductWarehouse=@GUIDProductWarehouse", m_Session.Connections.ConnectionADODotNet)
      CMD.Parameters.Add("@Qty", SqlDbType.Decimal).SourceColumn = "Qty"
      CMD.Parameters.Add("@BuildChecked", SqlDbType.Bit).SourceColumn = "BuildChecked"
      CMD.Parameters.Add("@GUIDProductWarehouse", SqlDbType.UniqueIdentifier).SourceColumn = "GUIDProductWarehouse"

      DA.UpdateCommand = CMD

      DA.Update(m_WorkOrders)

    End Sub

    ''' <summary>
    ''' Returns string GUIDs of the DefaultView rows whose ProductID, Description or any reference
    ''' DocNumber matches the search terms, in view order; blank search text returns every row.
    ''' </summary>
    Public Function [Find](ByVal LookFor As String) As String()

      Dim ToReturn As New List(Of String)

      Dim Terms = New SearchTerms(LookFor)

      For Each View As DataRowView In m_WorkOrders.DefaultView

        ' With no terms every row counts as found, so the tests below are skipped.
        Dim Found As Boolean = Terms.Count = 0

        If Not Found Then Found = Terms.Match(New SearchText(View("ProductID"), False))
        If Not Found Then Found = Terms.Match(New SearchText(View("Description"), False))

        If Not Found Then
          For Each ReferenceView In m_ReferenceByPW.FindRows(View("GUIDProductWarehouse"))
            Found = Terms.Match(New SearchText(ReferenceView("DocNumber")))
            ' One matching reference document is enough.
            If Found Then Exit For
          Next
        End If

        If Found Then ToReturn.Add(ToStringGuid(View("GUIDProductWarehouse")))

      Next

      Return ToReturn.ToArray

    End Function

    ''' <summary>
    ''' Creates an assembly TRD that includes the Qty of each item from the order reflected in the product warehouse.
    ''' </summary>
    Public Function CreateAssemblySession(ByRef Message As String, ByRef Include As Boolean()) As Integer

      ' Include, when given, is indexed by DefaultView position and must cover every row; rows set
      ' to false are skipped, as are rows without BuildChecked.
      Message = ""

      Try

        Dim Session As ACCTivate.Documents.InventoryAssemblySession = Nothing

        For RowInd As Integer = 0 To m_WorkOrders.DefaultView.Count - 1

          Dim Row = m_WorkOrders.DefaultView(RowInd)

          If Include IsNot Nothing AndAlso Not Include(RowInd) Then
            Continue For
          ElseIf Not FalseIfNull(Row("BuildChecked")) Then
            Continue For
          Else

            Dim Qty As Decimal = ZeroIfNull(Row("Qty"))
            Dim QtyInt As Integer = 1
            ' For control type "#", the whole quantity becomes that many separate transactions of
            ' assembly quantity 1; for example, Qty 3 gives three transactions. Other rows get one
            ' transaction with the full Qty.
            If CStr2(Row.Item("InventoryControlType")) = "#" Then
              ' Set Qty to the whole number of of the Qty
              QtyInt = CInt2(Qty)
              Qty = 1
            End If

            If Qty > 0 AndAlso QtyInt > 0 Then

              ' The session is created only when a row qualifies; if none does, the method returns
              ' -1 and Message stays empty.
              If Session Is Nothing Then Session = New ACCTivate.Documents.InventoryAssemblySession(Me.m_Session)

              For Ind As Integer = 1 To QtyInt
                With Session.CreateTransaction
                  .GUIDWarehouse = ToStringGuid(Row("GUIDWarehouse"))
                  .GUIDProduct = ToStringGuid(Row("GUIDProduct"))
                  .AssemblyQuantity = Qty
                End With
              Next

            End If

          End If

        Next

        If Session IsNot Nothing Then

          ' Saves the current edits before the qualifying rows' build fields are cleared.
          Update()

          Dim Where As New Text.StringBuilder
          ' The same filter as above picks the rows whose build quantity and check are reset.
          For RowInd As Integer = 0 To m_WorkOrders.DefaultView.Count - 1
            Dim Row = m_WorkOrders.DefaultView(RowInd)
            If Include IsNot Nothing AndAlso Not Include(RowInd) Then
              Continue For
            ElseIf Not FalseIfNull(Row("BuildChecked")) Then
              Continue For
            Else
              WhereGUIDProductWarehouseIn(Where, "", Row.Row)
            End If
          Next

          WhereGUIDProductWarehouseEnd(Where)

          ' Clearing the build fields and saving the session run inside one transaction, committed
          ' only after both succeed.
          Using Transaction = m_Session.Connections.BeginTransaction
            If Where.Length > 0 Then
              m_Session.Connections.ExecuteADODotNetCommand("UPDATE tbProductWarehouse SET BuildQty = 0, BuildChecked = 0 WHERE " & Where.ToString)
            End If
            Session.Update()
            Transaction.Commit()
          End Using

          ' So this generates a new version of the values

          Resync(True)

          ' Success returns the new register number; an exception returns -1, with its text in
          ' Message.
          Return Session.RegNumber

        End If

      Catch ex As Exception

        Message = ex.Message

      End Try

      Return -1

    End Function


    ''' <summary>
    ''' Counts visible rows whose build Qty is below SuggestedQty, treating nulls as 0.
    ''' </summary>
    Public Function BelowSuggestedQtyCount() As Integer

      Dim Count As Integer = 0

      For Each MyRow As DataRowView In m_WorkOrders.DefaultView

        If ZeroIfNull(MyRow("Qty")) < ZeroIfNull(MyRow("SuggestedQty")) Then
          Count += 1
        End If

      Next

      Return Count


    End Function

    ''' <summary>
    ''' WarningIcon already requires BuildChecked, so this counts the rows whose warning column is
    ''' true.
    ''' </summary>
    Public Function CheckedWarningCount() As Integer

      Dim Count As Integer = 0

      For Each MyRow As DataRowView In m_WorkOrders.DefaultView

        If FalseIfNull(MyRow("BuildChecked")) And FalseIfNull(MyRow("WarningIcon")) Then
          Count += 1
        End If

      Next

      Return Count


    End Function

  End Class

End Namespace
