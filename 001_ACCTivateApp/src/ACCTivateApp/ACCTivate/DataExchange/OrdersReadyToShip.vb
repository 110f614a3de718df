' Loads order data linked to a shopping-cart template from the database. Each class runs its query
' once, in its constructor, bound to the template's GUID and a last-sync or last-read date, and
' exposes the resulting DataTables. OrdersReadyToShip also indexes line and lot rows by their
' parent GUID. After a load with no order keys, it records its read time in the template. Its
' Update writes each changed order's ShipWorkstationExportDate back through the session's
' connection and transaction.
Imports System.Text

Namespace ACCTivateApp.ACCTivate.DataExchange
    ''' <summary>
    ''' Holds orders that have a web order number and lines that have a web line ID, entered since
    ''' the template's last sync date. If there is no such date, it holds all of them.
    ''' </summary>
    Public Class OrderAcknowledgments
        Private m_Orders As DataTable
        Private m_Details As DataTable

        Sub New(Session As Session, Template As ShoppingCartTemplate)
            ' Two SELECTs in one batch fill the tables named Orders and Details, in that order.
            ' The line query limits orders only by template and date, not by web order number, so
            ' a line with a web line ID is listed even when its order has no web order number.
            Dim sSQL As String = _
                 "SELECT WebOrderNumber, WebOrderID, Completed " & _
                 "FROM tbOrders " & _
                 "WHERE GUIDTemplate = @GUIDTemplate AND (EntryDate >= @CreatedDate OR @CreatedDate IS NULL) AND COALESCE(WebOrderNumber, '') <> '' " & _
                 "SELECT WebOrderLineID " & _
                 "FROM tbOrderDetail " & _
                 "WHERE GUIDOrder IN (SELECT GUIDOrder FROM tbOrders WHERE GUIDTemplate = @GUIDTemplate AND (EntryDate >= @CreatedDate OR @CreatedDate IS NULL)) AND COALESCE(WebOrderLineID, '') <> ''"
            Dim cmm As New SqlClient.SqlCommand
            Dim ds As DataSet

            cmm.CommandText = sSQL
            cmm.CommandType = CommandType.Text
            cmm.Parameters.Add("GUIDTemplate", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(Template.GUIDTemplate)
            ' A Nothing last-sync date is sent as DBNull. That makes "@CreatedDate IS NULL" true,
            ' which turns off the date filter.
            cmm.Parameters.Add("CreatedDate", SqlDbType.DateTime).Value = Common.IfNull(Template.GetLastSyncDate(), DBNull.Value)
            ds = Session.Connections.ReturnDataSet(cmm, {"Orders", "Details"}, False)
            m_Orders = ds.Tables("Orders")
            m_Details = ds.Tables("Details")
        End Sub

        ReadOnly Property Orders As DataTable
            Get
                Return m_Orders
            End Get
        End Property

        ReadOnly Property Details As DataTable
            Get
                Return m_Details
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds web orders with their status, a Deleted flag, a derived credit status and the workflow
    ''' status abbreviation.
    ''' </summary>
    Public Class OrderStatusChanges
        Private m_Orders As DataTable

        Sub New(Session As Session, Template As ShoppingCartTemplate)
            ' CreditStatus is empty for status C or X, "Manual Hold" when ManualHold is set, and
            ' empty once the hold is released. Otherwise it is the customer's credit status. The
            ' cases are checked in that order. Deleted is 1 only for X. IsVELVATRA() picks which
            ' customer key joins the credit status.
            Dim oSQL As String = _
                 "SELECT o.WebOrderNumber, o.WebOrderID, o.OrderStatus, o.Completed, " & _
                 "CASE WHEN o.OrderStatus IN ('X') THEN 1 ELSE 0 END AS Deleted, " & _
                 "CASE WHEN o.OrderStatus IN ('C', 'X') THEN '' WHEN o.ManualHold <> 0 THEN 'Manual Hold' " & _
                 "WHEN NOT HoldReleasedDate IS NULL THEN '' ELSE (SELECT CreditStatus FROM CustomerCreditStatus ccs WHERE " & If(IsVELVATRA(), "ccs.CustId = o.CustomerID", "ccs.GUIDCustomer = o.GUIDCustomer") & ") END AS CreditStatus, " & _
                 "owfs.Abbreviation AS OrderWorkFlowStatus " & _
                 "FROM tbOrders o " & _
                 "LEFT JOIN tbOrderWorkFlowStatus owfs ON owfs.GUIDOrderWorkFlowStatus = o.GUIDOrderWorkFlowStatus " & _
                 "WHERE o.GUIDTemplate = @GUIDTemplate AND (o.UpdatedDate >= @UpdatedDate OR @UpdatedDate IS NULL) AND COALESCE(o.WebOrderNumber, '') <> ''"
            Dim cmm As New SqlClient.SqlCommand
            Dim ds As DataSet

            cmm.CommandText = oSQL
            cmm.CommandType = CommandType.Text
            cmm.Parameters.Add("GUIDTemplate", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(Template.GUIDTemplate)
            ' The filter is on UpdatedDate, not EntryDate, so an order edited after the last sync
            ' is listed again even if it was entered earlier.
            cmm.Parameters.Add("UpdatedDate", SqlDbType.DateTime).Value = Common.IfNull(Template.GetLastSyncDate(), DBNull.Value)
            ds = Session.Connections.ReturnDataSet(cmm, {"Orders"}, False)
            m_Orders = ds.Tables("Orders")
        End Sub

        ReadOnly Property Orders As DataTable
            Get
                Return m_Orders
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Selects orders that use one of the template's ship-via methods, are in status S, are not of
    ''' type C or Q, and have at least one top-level P, N or S line with a nonzero scheduled
    ''' quantity. The matching lines and lots are loaded with them.
    ''' </summary>
    Public Class OrdersReadyToShip
        Protected m_Session As Session
        Protected m_Orders As DataTable
        Protected m_Details As DataTable
        ''' <summary>
        ''' Sorted on GUIDOrder, the key that GetDetails searches.
        ''' </summary>
        Protected m_DetailsByGUIDOrder As DataView
        Protected m_Lots As DataTable
        Protected m_LotsByGUIDOrderDetail As DataView
        ''' <summary>
        ''' When OrderPKs is given, only those orders are considered and the updated-date filter is
        ''' replaced by 1=1. ByGUID chooses whether the keys are matched against GUIDOrder or
        ''' OrderNumber.
        ''' </summary>
        Public Sub New(Session As Session, Template As ShoppingCartTemplate, Optional OrderPKs() As String = Nothing, Optional ByGUID As Boolean = True)

            Dim sbXtraWhere As New StringBuilder
            Dim lstParamNames As New List(Of String)
            If Not OrderPKs Is Nothing AndAlso OrderPKs.Length > 0 Then
                sbXtraWhere.Append(" AND ")
                sbXtraWhere.Append(If(ByGUID, "GUIDOrder IN (", "OrderNumber IN ("))
                ' Creates one parameter per key. For example, three keys give "@OrderPK0,
                ' @OrderPK1, @OrderPK2", so key values never enter the SQL text.
                For i As Integer = 0 To OrderPKs.Length - 1
                    lstParamNames.Add("@OrderPK" & i)
                Next
                sbXtraWhere.Append(Join(lstParamNames.ToArray(), ", "))
                sbXtraWhere.Append(")")
            End If

            ' The batch first collects matching order GUIDs in a table variable, then returns
            ' three result sets from it. The first is the orders, with PackageCount equal to the
            ' number of packs across all of that order's shipments. The second is the P, N and S
            ' lines with nonzero QtyScheduled at any component level, with the product UPC. The
            ' third is every lot of every line of those orders, whatever the line type.
            Dim sSQL As String = _
                " DECLARE @GUIDOrders AS TABLE(GUIDOrder UNIQUEIDENTIFIER)" & _
                " INSERT INTO @GUIDOrders" & _
                " SELECT GUIDOrder" & _
                " FROM tbOrders o" & _
                " INNER JOIN tbShipVia sv ON o.ShipVia = sv.ShipVia" & _
                " WHERE " & If(sbXtraWhere.Length = 0, "(o.UpdatedDate >= @UpdatedDate OR @UpdatedDate IS NULL)", "1=1") & sbXtraWhere.ToString & _
                " AND NOT o.Type IN ('C', 'Q')" & _
                " AND o.OrderStatus = 'S'" & _
                " AND EXISTS (SELECT * FROM tbOrderDetail WHERE GUIDOrder = o.GUIDOrder AND ComponentLevel = 0 AND (LineType IN ('P', 'N', 'S') AND QtyScheduled <> 0))" & _
                " AND sv.GUIDTemplate = @GUIDTemplate" & _
                " SELECT *, (SELECT COUNT(*) FROM tbShipmentOrder so INNER JOIN tbShipmentPack sp ON sp.GUIDShipment = so.GUIDShipment WHERE so.GUIDOrder = o.GUIDOrder) AS PackageCount" & _
                " FROM Orders o WHERE GUIDOrder IN (SELECT GUIDOrder FROM @GUIDOrders)" & _
                " SELECT *, (SELECT UPC FROM Product WHERE GUIDProduct = OrderDetail.GUIDProduct) AS [UPC]" & _
                " FROM OrderDetail WHERE GUIDOrder IN (SELECT GUIDOrder FROM @GUIDOrders) AND LineType IN ('P', 'N', 'S') AND QtyScheduled <> 0" & _
                " SELECT * FROM OrderDetailLot WHERE GUIDOrderDetail IN (SELECT GUIDOrderDetail FROM tbOrderDetail WHERE GUIDOrder IN (SELECT GUIDOrder FROM @GUIDOrders))"
            Dim cmm As New SqlClient.SqlCommand
            Dim ds As DataSet

            cmm.CommandText = sSQL
            cmm.CommandType = CommandType.Text
            cmm.Parameters.Add("@UpdatedDate", SqlDbType.DateTime).Value = Template.GetLastReadyToShipUpdatedDate().ToAdo
            cmm.Parameters.Add("@GUIDTemplate", SqlDbType.UniqueIdentifier).Value = ToGuid(Template.GUIDTemplate)
            For i As Integer = 0 To lstParamNames.Count - 1
                ' A Nothing key is sent as DBNull, which matches no row inside IN.
                cmm.Parameters.Add(lstParamNames(i), SqlDbType.NVarChar).Value = If(CObj(OrderPKs(i)), DBNull.Value)
            Next
            ' The time is taken before the read, so rows changed while the query runs are read
            ' again by the next load with no keys instead of being missed.
            Dim dtReadStart As Date = Now
            ds = Session.Connections.ReturnDataSet(cmm, {"Orders", "OrderDetail", "OrderDetailLot"}, False)

            m_Session = Session
            m_Orders = ds.Tables("Orders")
            ' This column exists only in memory and starts empty on every row. GetExportedCount
            ' counts the rows where it has been set true.
            m_Orders.Columns.Add("Exported", GetType(Boolean))
            m_Details = ds.Tables("OrderDetail")
            m_Lots = ds.Tables("OrderDetailLot")

            m_DetailsByGUIDOrder = New DataView(m_Details, "", "GUIDOrder", DataViewRowState.CurrentRows)
            m_LotsByGUIDOrderDetail = New DataView(m_Lots, "", "GUIDOrderDetail", DataViewRowState.CurrentRows)
            ' Records the time of this read for the next unfiltered load. It is set only when no keys
            ' were given.
            If sbXtraWhere.Length = 0 Then
                Template.SetOption("Orders", "LastReadyToShipUpdatedDate", ShoppingCartTemplate.FormatOptionDate(dtReadStart))
            End If
        End Sub

        ReadOnly Property Orders As DataTable
            Get
                Return m_Orders
            End Get
        End Property

        ''' <summary>
        ''' The index is zero-based over the order rows, and an out-of-range index throws.
        ''' </summary>
        Default ReadOnly Property Item(Index As Integer) As DataRow
            Get
                Return m_Orders.Rows(Index)
            End Get
        End Property

        ReadOnly Property Count As Integer
            Get
                Return m_Orders.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Builds the result in the implicit return variable, which starts at 0, so an empty table
        ''' gives 0.
        ''' </summary>
        Public Function GetExportedCount() As Integer
            For Each objRow In m_Orders.Rows
                If FalseIfNull(objRow("Exported")) Then
                    GetExportedCount += 1
                End If
            Next
        End Function

        Function GetDetails(GUIDOrder As Guid) As DataRow()
            Return m_DetailsByGUIDOrder.FindDataRows(GUIDOrder)
        End Function

        Function GetLots(GUIDOrderDetail As Guid) As DataRow()
            Return m_LotsByGUIDOrderDetail.FindDataRows(GUIDOrderDetail)
        End Function

        ''' <summary>
        ''' The adapter runs the UPDATE for each row in Modified state. Setting Exported also marks
        ''' a row Modified, so that row's export date is written too. The table must hold no added
        ''' or deleted rows, because no insert or delete command is set and the adapter would throw.
        ''' </summary>
        Public Sub Update()
            Dim adpOrders As New SqlClient.SqlDataAdapter
            Dim cmm As SqlClient.SqlCommand
            Dim prm As SqlClient.SqlParameter

            cmm = New SqlClient.SqlCommand("UPDATE tbOrders SET [ShipWorkstationExportDate] = @ShipWorkstationExportDate WHERE GUIDOrder = @GUIDOrder", m_Session.Connections.ConnectionADODotNet, m_Session.Connections.TransactionADODotNet)
            cmm.CommandType = CommandType.Text
            cmm.Connection = m_Session.Connections.ConnectionADODotNet
            cmm.Transaction = m_Session.Connections.TransactionADODotNet

            prm = cmm.Parameters.Add("@ShipWorkstationExportDate", SqlDbType.DateTime)
            ' The new value comes from the row's current ShipWorkstationExportDate.
            prm.SourceVersion = DataRowVersion.Current
            prm.SourceColumn = "ShipWorkstationExportDate"

            prm = cmm.Parameters.Add("@GUIDOrder", SqlDbType.UniqueIdentifier)
            ' GUIDOrder comes from the row's original version, so the UPDATE still targets the
            ' loaded order even if the key was changed in memory.
            prm.SourceVersion = DataRowVersion.Original
            prm.SourceColumn = "GUIDOrder"

            adpOrders.UpdateCommand = cmm
            adpOrders.Update(m_Orders)
        End Sub
    End Class
End Namespace
